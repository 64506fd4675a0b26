Partial Public Class editor_licensing_licensePricing

    '''<summary>
    '''hid_schemeGUID control.
    '''</summary>
    Protected WithEvents hid_schemeGUID As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_customerGUID control.
    '''</summary>
    Protected WithEvents hid_customerGUID As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''div_licenseSchemes control.
    '''</summary>
    Protected WithEvents div_licenseSchemes As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''rGrid control.
    '''</summary>
    Protected WithEvents rGrid As Global.Telerik.Web.UI.RadGrid

    '''<summary>
    '''div_licensePricing control.
    '''</summary>
    Protected WithEvents div_licensePricing As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btn_dummy control.
    '''</summary>
    Protected WithEvents btn_dummy As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''rCal_CalculationStart control.
    '''</summary>
    Protected WithEvents rCal_CalculationStart As Global.Telerik.Web.UI.RadMonthYearPicker

    '''<summary>
    '''div_datePicker control.
    '''</summary>
    Protected WithEvents div_datePicker As Global.System.Web.UI.HtmlControls.HtmlGenericControl

End Class
