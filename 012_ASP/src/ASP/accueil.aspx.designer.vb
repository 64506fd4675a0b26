Option Strict On
Option Explicit On


Namespace ASP
End Namespace
