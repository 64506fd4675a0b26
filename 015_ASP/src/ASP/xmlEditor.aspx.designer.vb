Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class temp_dev_xmleditor_xmleditor_aspx
    Inherits Global.temp_dev_xmlEditor_xmlEditor

    Private Shared s_initialized As Boolean
    Private Shared s_fileDependencies As Object


    Private Const HeadContent As String = vbCrLf &
        "    <style type=""text/css"">" & vbCrLf &
        "        .div_value { display:none; position:fixed; top:80px; left:320px; }" & vbCrLf &
        "    </style>" & vbCrLf &
        "    <script src=""../../js/jquery.js""></script>" & vbCrLf &
        "    <script type=""text/javascript"">" & vbCrLf &
        "        // DIALOGIZE V.3.0" & vbCrLf &
        "        $.fn.ak_dialogizev3 = function (options) {" & vbCrLf &
        "            // dialog types" & vbCrLf &
        "            // -1: defaukt" & vbCrLf &
        "            //  0: NOK" & vbCrLf &
        "            //  1: OK" & vbCrLf &
        "            //  9: loading" & vbCrLf &
        "            " & vbCrLf &
        "            // plugin object will be appended into this holder object" & vbCrLf &
        "            var $holder = $(this);" & vbCrLf &
        "            // overlay object" & vbCrLf &
        "            var $overlay = $('<div/>');" & vbCrLf &
        "            // dialog wrapper object, containing content div" & vbCrLf &
        "            var $dialog = $('<div/>');" & vbCrLf &
        vbCrLf &
        "            // the output object (that will be returned)" & vbCrLf &
        "            var output = {" & vbCrLf &
        "                // define the close function" & vbCrLf &
        "                'close': function () {" & vbCrLf &
        "                    // remove dialog wrapper object from the DOM as well as the overlay" & vbCrLf &
        "                    $overlay.hide();" & vbCrLf &
        "                    $dialog.hide();" & vbCrLf &
        "                }," & vbCrLf &
        "                // define the show function" & vbCrLf &
        "                'show': function (options) {" & vbCrLf &
        "                    var settings = $.extend({" & vbCrLf &
        "                        modal: true," & vbCrLf &
        "                        width: 0," & vbCrLf &
        "                        height: 0," & vbCrLf &
        "                        timer: 0," & vbCrLf &
        "                        type: -1," & vbCrLf &
        "                        enableClose: true," & vbCrLf &
        "                        title: 'dialog title here...'," & vbCrLf &
        "                        content: 'set dialog content here...'," & vbCrLf &
        "                        control: null," & vbCrLf &
        "                        cssMasterClass: 'akDialogizeV3'," & vbCrLf &
        "                        cssOverlay: 'overlay'," & vbCrLf &
        "                        cssDialog: 'dialog'," & vbCrLf &
        "                        cssHeader: 'header'," & vbCrLf &
        "                        cssContent: 'content'," & vbCrLf &
        "                        cssClose: 'btnClose'" & vbCrLf &
        "                    }, options);" & vbCrLf &
        vbCrLf &
        "                    $overlay.show();" & vbCrLf &
        "                    $dialog.show();" & vbCrLf &
        "                    " & vbCrLf &
        "                    // append the overlay div if ""modal"" is true" & vbCrLf &
        "                    if (settings.modal) $overlay.addClass(settings.cssMasterClass).addClass(settings.cssOverlay).appendTo($holder);" & vbCrLf &
        vbCrLf &
        "                    // define dialog, clear all object inside and set css classes" & vbCrLf &
        "                    $dialog.addClass(settings.cssMasterClass).addClass(settings.cssDialog).empty().appendTo($holder);" & vbCrLf &
        "                    if (settings.type > -1) $dialog.addClass('type' + settings.type);" & vbCrLf &
        vbCrLf &
        "                    // define content div with text and class" & vbCrLf &
        "                    if (settings.control != null) {" & vbCrLf &
        "                        settings.control.appendTo($dialog).show();" & vbCrLf &
        "                    } else {" & vbCrLf &
        "                        $dialog.append($('<div/>').addClass(settings.cssContent).html(settings.content));" & vbCrLf &
        "                    }" & vbCrLf &
        "                    " & vbCrLf &
        vbCrLf &
        "                    // show the close button if ""enableClose"" is true" & vbCrLf &
        "                    if (settings.enableClose) {" & vbCrLf &
        "                        $dialog.append($('<div/>').addClass(settings.cssClose).on('click', function () { output.close() }));" & vbCrLf &
        "                        $overlay.off('click').on('click', function () { output.close() });" & vbCrLf &
        "                    }" & vbCrLf &
        vbCrLf &
        "                    // remove old type css classes" & vbCrLf &
        "                    for (var t = 0; t < 10; t++) $dialog.removeClass('type' + t);" & vbCrLf &
        vbCrLf &
        "                    // add css class according to type" & vbCrLf &
        "                    if (settings.type > -1) $dialog.addClass('type' + settings.type);" & vbCrLf &
        vbCrLf &
        "                    // auto close dialog if ""timer"" is set" & vbCrLf &
        "                    if (settings.timer > 0) {" & vbCrLf &
        "                        window.setTimeout(function () {" & vbCrLf &
        "                            output.close();" & vbCrLf &
        "                        }, settings.timer * 1000);" & vbCrLf &
        "                    }" & vbCrLf &
        vbCrLf &
        "                    // center dialog div" & vbCrLf &
        "                    $dialog.css({" & vbCrLf &
        "                        ""top"": ((($(window).height() - $dialog.outerHeight()) / 2) + $(window).scrollTop() + ""px"")," & vbCrLf &
        "                        ""left"": ((($(window).width() - $dialog.outerWidth()) / 2) + $(window).scrollLeft() + ""px"")" & vbCrLf &
        "                    });" & vbCrLf &
        "                }" & vbCrLf &
        "            }" & vbCrLf &
        vbCrLf &
        "            // adding css rules into the header" & vbCrLf &
        "            var css = """";" & vbCrLf &
        "            css += "".akDialogizeV3.overlay { position:fixed; top:0; left:0; height:100%; width:100%; background:black; opacity:0.5; filter:alpha(opacity=50); z-index:20000; }"";" & vbCrLf &
        "            css += "".akDialogizeV3.dialog { position:fixed; border:solid 1px dimgray; background:white; z-index:20001; min-width:380px; }"";" & vbCrLf &
        "            css += "".akDialogizeV3.dialog .content { padding:40px 20px 40px 90px; background:#e5e5e5 no-repeat 25px 25px url(data:image/png;base64,iVBORw0KGgoAAAANSUhEUgAAADAAAAAwCAMAAABg3Am1AAACH1BMVEUAAAAAAAAA//8AAH9VVVVVqqo/Pz8/f78zM2YqKlUqqtRIkdofP18zmcxFotAqP1U/lNQnOk4vP08tPEsqOFQ4m9Q1k9Y/mdg8kc4uOVE5ltAoPVEvQkstP1ErPU8qO0wvP089mtA8ltI6mNM4lNQpPlI8mtAtOk46ltEsP1I5mdIrPlA3ldM8l9QuP1E5ltA4mNEsPE0rO1EqP086lNQpPk4tPVE8ltI6mNIrPlE5ldM4l9QpPE4tP1E6mNI5ldMqP1A7mdQtPU4qPVEtP04sPVEtPVA7l9I6ltM5l9QrPU8qP1A8l9Q6l9IsPFA6ldIrP087ltQ6l9EsP046ltM6l9Q8ltIsPU87l9I6mNI6ltMrPk87ltQsPVA7l9I6mNIsPlEsPlAsPk8sPk8sPVA7l9IrPk86ltMsPlA7ltI7l9I6l9M7ltIsPlAqPU8rPk8sPk8sPVA6ltI7l9IrPlA6ldM6l9MsPU8qPU8rPVArPlAsPk8sPVAqPk4rPFA6ltI7ltEqPE4sPE87ltM7l9IsPVA6l9EqPk87l9M7ldM5l9M6ltI7l9IsPk47l9EqPE85ldM6ltM7l9EsPVAqPk4rPlAsPU4sPk8sPlArPU8sPk4qPVAsPFAsPVA6ldI7l9E7ldE5l9M5ltM7ldM5ldE6l9E7ldM5l9M5ldI7l9E5l9M5l9M7ldM7l9E7ldE7l9M5ldE5l9E5ldM7l9E7l9PfcmSaAAAAtHRSTlMAAQECAwMEBAUGBgcICgsMDA0QERISExQVFhYZGxwdHiAhIiMkJSYnJygoKSkqLCwtLi8wMDEyMzQ1NTY3ODk6PDw+QkRLT1FTVFdZWVtcXF1fYGFkZWZnZ2hpamtsbG1ucnN3eHl6en+EhYiJj5GTlJWVlpiYmZqdnp+goaOlpqiprbCxsrO0tLW2t7i5ubq6vL6/wMHDxMXHycvOz9rb3N3e3+bn6Orr7O7v8PHy9vf4/P2Eyq7yAAACgElEQVQYGd3B+T/TcRwH8Nf3q1GuVGaiRCTJQslEkS5HWK5CoktydDkrleVYlIScnUNyzVzvP7A99tjnu89nRn72fGKH8ojLqqyursyMVWEb/Ap6LGS3ZMz3w9aC6i1kashJUHt6qhNyGifJUqfB5uQK81p7Kjhp7WuLZTI2EdhPfZFwEjVAHzVwKWJquQgu3FwxhcOFiL+zOtjtu9/dfW8v7JJmZ45ig8Cp2SjYHfp+OyTkzrdg2EXPmQLgRO5f1oHpvgCrix1gkld6ZYgqqAjMwQ+w+ewPppRKIAgy90GR+AQ2z+OhGFwIAK9+LRKKUy9g03ocipj1WnD8LO1wCH4Pmw5/OBiWfOFQQKlw2DUMm2EJDumkh0OPCbwxCVZuw+BNdUHhYWkA710orI69Aq/ZrAITRzng3b0Oqxu3wNOTFkwWJYB3pglWL0+Ap6MMMJWkBs9tQgKkMQk8DZWDqSZPCNpOAvGtEHhRFZhq8oTg2iPg8VUIvKgKTCWpIfAehTS6BwINlYPJpASIXp8+2wSRjjLAxFIORJeePjsPkZ60YFRLjRBJEyMSRC2LKiiMk3BSmAeRPN0Jh3xKw3+kUy4c/CztEBzIzt4PgcHsA07dWhQ45348ePgzERzteg14msUBcMYOA6Ej4AzNqyEoo2IovL/A6qs7FGVUDJH8aSUJjDTuDuwehyJl1SjDicY0Gw2msC3kyNs8MNFzv9TYIHxmLhnMlTdtl8GkzP0JgwvhppVSuFC2+jsMLgX00mAMnGiHyKjGJuSShXVDOjjphvX5YhmbC6hdoqlmvU7j5aXR6VumyVyjxtZ89V1msjN35vpgG1TajPKqqvIMrQo70z8iuquDH1UwXQAAAABJRU5ErkJggg==); }"";" & vbCrLf &
        "            css += "".akDialogizeV3.dialog .btnClose { position:absolute; top:0; right:0; font-family:'comic sans ms'; font-size:11px; padding:0 12px; line-height:24px; height:24px; }"";" & vbCrLf &
        "            css += "".akDialogizeV3.dialog .btnClose:after { content:'x'; text-transform:uppercase; }"";" & vbCrLf &
        "            css += "".akDialogizeV3.dialog .btnClose:hover { cursor:pointer; background:firebrick; }"";" & vbCrLf &
        "            // NOK style" & vbCrLf &
        "            css += "".akDialogizeV3.dialog.type0 .content { background-color:papayawhip; border-color:crimson; background-image:url(data:image/png;base64,iVBORw0KGgoAAAANSUhEUgAAADAAAAAwCAYAAABXAvmHAAAABHNCSVQICAgIfAhkiAAAAAlwSFlzAAALEwAACxMBAJqcGAAACGZJREFUaIHtWXtw1NUZPd+3m1cFUoQBLAydUgqS7CZRRoTdJFsER4SaBKZBawFlBEwCBTrWPrUxxRadopWW7gZoDCAOKhYSS5VWoWxehDebTTYFx4q0VF4poLSEZH/f1z9CZvLY3z4g9jHD+Wtn77nnO2fv3d/d/S5wEzdxE//XoL4SmrimcbTFIlMUNAEiY5X5NgD9rw1/CtW/A3rMAtovTLvqCuwf9EXdGwrgWtPYL2jRx0RkPjOnX3v7rALNgJwk0GUAUGg/gEcSMA7AkA6aHBWl8n79pOzdeRn//I8GGL/2YFyCJHybRL4H5lshul8t2GxVy86qwtT3w83NXHd0jAjfR6pzAb4LkBYorbSeaVntLZkc/MwDZJX67hTFZoDHKWSHwLKivtC2P1YdAMgsbbpbVZ4GMEOgTWTwnLoltqOxaMQUwOH2L1CSNQDOsuLx2qL0d2KZb6rraZhOSmtFZTBARXsXp5VHO5ejJTrd/qeIsB7g3Wq1ZPSVeQCoK0x7u82wZBDRHmZ62eH2/zDauVEFcHr83wFhhUA3jhjU/ED9Qts/rt9uaBz4VkpL3JmWBwS6kQg/dbr9y6OZF3ELOTy+XBJsB9PrtQX2h0GkN243DIqVJw1p3MKQfCLOqSmy7whHD7sCzrWNIxVcDsbBC4P4kc/cPACUkCQHE+YJ82FV2TjRc2R4OHr4LWToL6GIZ4s+GJhta+tTo2Gwc9mYq0R4EOBEi1peCsc13UKZpb4pqvyeKr5bV2T/uRkvxTVzGqvco0rn2jlYfty743y4gi6Xy3peB+ZAdaSC6gLVFaaPYKe74fsgWkmiX61ZnOYNxTFdAcPAU1D87eJgWm3GsWXlPkui00n5NVX50GrwWzbXrNvN+OOn5iefMz7/NinGkuIEkxalZuWWmPH7tyf+QkQ+FqKnzTgh4VzTlOr0+NXpbnjCjJPiyh9my8rt9ihNcX5tpC07rzZUiPFT85NTs/PeS3HlZXZ935ad92bq5Lwvm9VxuP1POj1+nbS2IeQHE3IF1CJzIWin9uAmM2GStlFK6HZqBmp3nBQj+A2olHUNMX5qfnJrW/tvlfBMwFtR011IvWRImlkdI043CRBkwdyoA5BiujK8NcvuPGcmbGUEAHIAxd00eoboNM/Qkl7mAUDhAFmbzersW5h2hqFVgE6PKsBdvwoMgoqNoLvNRAHA5628yMCrtixfebgQV9quVjK0xF9VWd1TIzUrdzmAlkbvtj+Hq6Wg3RCkZ7obBkYMYI1rTwUzqdChcKIA4K+qWAfggC3Lt8EsBIn1R2bmFbA3VmUsjVSHVA6DmUCUEjEAC40GAIODxyMJA0BjdcUaAe1LyT6yMT8/39IzRFPNttpe5rPzlilgD1RnLARKJFINZT4OAAL5SsQAAAYCgCUusSWaAAAQqN7+awLtDXzcvqlniJ6wZc9cqqpp0ZoHgKt09drZYom8hQBKAoDhA/z/ika8E01VlW6QHgmcbl9vxrFn5T4qYjhjMQ8Aowb+5TIAkOotPcd6ByC0AsDF1jGJ0RYAgNETpg0g0Awi2mLGMcTYzUzD0zJ9o2PRPvWJ/XMdr/RKz7FeARR0CQAutVKv5TLDWEdO/8T4xAoQ/ayxavu7ZryOL7bxsJCUjcue1Ws/m0Fb5VYAANHFnmO9Ayg+AABrO0dVYKwjp3+clSrAtDKc+U4EanecFJFvskhZuBO4KyxsdHrp1cnoFSBeEOgYoYxIwimu/H5WK28H+LlQ5m1ZeUts2bkbQj1iVYNz1JAye+asUZHqKHV4ETUCEQN4l9hOq+j7gHFPBF0io/11Aj0fynxqdm4RIA4AzWaHHQyZZ3Dw5bR77+315ewGwWRAmvcWZZyNGAAAiOkdAk+ZsPr4ADPNFFeekxjHQpp35RVCyDluWMLcxqrK5xXqNwvBSlvkyi0zzeqMX3swWSD3QGlnqPGQAQzQqwCS4uNaHzIThiHDoOh12Nmy8gqg6ky5LW7e1q1bDQBoqq5cZRZClS8JUbJZmUSJf4iZE5l1c9QB6gtt+wU4ZICeQLGG5MTFG3tBMrPrwWXPzlskJM6UofGPdJrvRNcQnXNGT5uWQCwLwcE/hKqR/8YbFog+CciB6oL0w6E4pv/InJ6GmQBtA7CgttBeFoqTmp0zD+DHCNgFIEWgF1KHxi/pab7bHFdeIVQXAGhW0O0ktKqpZvtrJh4eB6gUhJzaAvvvYgoAAA6Pfw9BbNRmjDP7aW3PnDFQLNZ0K3DC5608EU6vExMnfj3pUryMoPOWjwKBrSH/a9+9vmGotU0DSnykrsg+1UzLGq6QISi0Mh/SeHoFqveH6kr4a35/AcCeaIx3or7+zSsAzHuoxcqWYONmgBLZahSF0wrbldi32N6siqUA3ef0NK6KxeSNwDHU/yIBU5Vlcc2ijKh+FYeF093wotPjV4enYUUf+ItU61mnx68Ot8+0E9IV0TV3VclR2lhKwCJRKYtPGrDEO/9LrTfktAdc5R8mBlsvuwHMh6K0ttBWFE0jLabutNPjfwYiPwbDp4ZlfqytcDNMcjfdQSQbSMQOouLaorSoVzrm+wGn23c/lMsFGMys61hoZfVi+19j1QE6Wpcw9AeiWAjIWQI/WrfY/sdYNK73hiY5URJ+ApECgAmsbyn0lTjDssu7xHY53FzHb5r789X2KcqYA6EcYRECeYJticX7l435JFYvN3RHNmGdb4TV4OUkmAPGUAGCAHwMNEP1I6h+2lGF+oPoi9JxR5bOgFUhp6HYLCQv1Rfecep6PfTJLaWr+E/W9iGDs4h0iihNAGQswMOZYQEAERiAnAL4GLHuI9CuLwxqrt46e7bpif0/gYkv1CVNfKEu6b/t4yZuIgz+DQTuuyzfT9FbAAAAAElFTkSuQmCC); }""" & vbCrLf &
        "            // OK style" & vbCrLf &
        "            css += "".akDialogizeV3.dialog.type1 .content { background-color:honeydew; border-color:dodgerblue; background-image:url(data:image/png;base64,iVBORw0KGgoAAAANSUhEUgAAADAAAAAwCAYAAABXAvmHAAAABHNCSVQICAgIfAhkiAAAAAlwSFlzAAALEwAACxMBAJqcGAAAB2ZJREFUaIHtmW1wVNUZx//Pc3c3CQm0ktTUGaulCkM22S0UqoG8bMHJDCjmRYykVQRKK02AzhSBGSodS9XOtFU7dAhRHBSEFkpo86LMUKDY3byAlYxtEkJppYq2lFZAMGlIsnufpx9gbUju7t7dAF/k/+3ec59zfr/cm3vungPcyI18ukNXs6+c/Ps9IIdHIeMBGqvQVIKGQHSOlE6qckePMbrtpH9r31UbdKT1Hl/xPSr8KFTuBXM6AIiIyYwLAP8XEAeAdIBdAADRPiV9A0w7evDZ2pHKJCpAnsKSryvoCQBuAT4ioAGkBwnGW0k9GSfa2jYFBxd4fGW3iqmTQDpDicoYGAfBGRCeT+oNrW9re733ughk5d2fbRjGJgDTBWg3oD+5OKr/N+/s3dsfTz/ZvpKvQXQ1Ec8G8AGUKjub6vbEyxOXQE5h6TcFsgFAD5RXdTXVvwpA4x10cDwFxYVKXAPALaq/+Byff9zv94fs1tsWyC4s+TGB1gCyj4PG/PZDdf9JiNgid86alZTUm/QsgZaJ6H4Yrge6/LU9dmptCeQUlvwUoFUCfaErMGkpsE5GhhxhnIKSJSDdqODm0QOOWYcP774YqyamQE5h2XcBXa/QDUcDDcuvDmrkZBcWP0rgLaq6+2hTw0MAMK26fREzzQXUJMErzUu99eHrowp4fGW5ppoBFnqts7nhQYzwebeb7ILStaryQ1JjymceWbeQgF5H8uinLn4cdDld/dVQOtBSlbM1qoDbXe6ijP4OBTtTXM7JbQdqL1wP+MshT0FxwehvPF1GSmdbqjxPhxt8r7ybHOr7ONBS+eW7AIAj9cDpwRUEnsCgJdcZHgDUCh4A/IvGXTHxWQp4i4pSobISitc6A3X7ryWpVabXtP/cCh4A8ms68gB6P3zssOpA+lIXgZFuijxzLUGtEg1++gvtU9XU5x3KJeFzlndACAshePtYc+Ob1xJ2aC7B41wkeDJRreIs8y/LOR0+P+wOZBeUfIGAKWBdaTmKKuXXdHxFGK5+GjjStmRq0PK6hOG9T0WDb12edWpw27A7oKCZAEDAvqFt0zb+6ea8ms4/KGExCcqTQ0mt+TWd7usBL+c+fGgovKUAAVMAdHcEGjqHtRE9K4o1LZXeqpYq7wpymg8rZPtIJOzA9x1ueLx7//oNVvXDBQgTRHEclpMW33Joqac1fNT82KS/GjDmieq2u6s7shKBB/BRrMem/2RbiQD32BKAIpNI/xlp0NznWlMGHwcqs/8mQvOYEZdEGL610vujaPCty7NOKfAPBqd48u+7yY5AGgDLL0GCbjRGpb1cvmuXMfj84WU576hJFQ7gVTsS8cBfGhfdACDkSIspIAyTAGPoeQBoqfTWKfjgqbMTt1tKGKhwsGyNJhEvPAAoIQkAyCkDMQWg6FahMZEAWitzXgpL+J5844rXcOt3PCdIKaJEIvAAQKpjACDpgnbHFgA+IMYXIwkMlghljh0m0Vzl/TspVTigW6a92D7xCnjF+XjhAUBB4yBy1up3s8VbSI8DcqfbXe6KKUHG7yNJsFMqYGLL3dUdWZ/AV3nXxQsPABC4wXzcqsliItNDALuM9P7caAKDJQZuzvjlUImmxya9K2RWOIDfjgT+dt+CZALuAtBq1T5MIMWV5BdBSMD3xhIISxDTgeDnM341VOLNysnvOQZC0xL+ywMYredngpGkqgdsCbQdqL3ALHtV5WHgyYi/F4ZKALTfSsL/vcnnE4W/nPkC+TC5N/OgLYHLeZmZb/X42ufaEQD+LxHKTN8xVCJReHfenNsEOpfB24culEUV6AxMboDIMdPUH5SXl1vOCZEklHhfKDN9x5QXjzhHAg8AxPwEC4vhCD4X6ZoId2CdKPNaZniO/Tu01K7AYIlkcV0hES98jq94KhG+paTVfz64J+KnTdRViez80j0K+Ijx1aOB+mPxiOTVdCwWwTwm2QKi2wGarSFHhR14b1FRqlxMeUuIx5imZB1vbRw2gYUT9Z9UDediAD0E7Lb6kIqWlkrPZih/W5WYiN92nD4z0w48AJL+1M0CTCDWR6LBAzYWtjwFxYWqvA+sR4IhnR2rwxGGsgtK1xNhOaArOwMNEZ/9Twrs9JpTWFwmwK8Bbgc553T5a0/Hroovbne5izMGNgG0ANCfdQYaVtups7246/aVzYKpuxnaTYbO7/A3Wk4siSR7RukdGsJOJkxVYO3RQL3t1ZC4ltcv7w3sAuCGYpvhDK6J9oaIFW9RUar0jVohpGsA7gNkYVegsTGePuLe4MjNfTClxxX8PoRWgYUA3gZgc2eg/pDdPjz5D3xJyFxAqksvbUvpzpDyir801f0rXp6E98jceXNuY8NYLaBFDIwC8L4CB1XpiMHmcRN0hpi6DaEUVblJQeMh6hWmGQx4AREIvy6EZ7qa6v+YKMeIdyndvvI0SHAuQe8jpRlgZES6VoBeiLYw43eGI7RzJI9fOFdzmxUAMLGg7BYnzPGqNBagNIH0MRsXSOhER7PnvWu1OXIjN/Jpzf8A96PLMoqtNuEAAAAASUVORK5CYII=); }""" & vbCrLf &
        "            // loading style" & vbCrLf &
        "            css += "".akDialogizeV3.dialog.type9 .content { background-color:azure; border-color:dodgerblue; background-position:35px 70px; background-image:url(../../skins/default/images/loading_metro.gif); }""" & vbCrLf &
        vbCrLf &
        "            $('<style type=""text/css"" />').html(css).appendTo($('head'));" & vbCrLf &
        vbCrLf &
        "            // return plugin object" & vbCrLf &
        "            return output;" & vbCrLf &
        "        }" & vbCrLf &
        "    </script>" & vbCrLf

    Public Sub New()
        Me.AppRelativeVirtualPath = "~/temp_dev/xmlEditor/xmlEditor.aspx"
        If Not s_initialized Then
            Dim dependencies(1) As String
            dependencies(0) = "~/temp_dev/xmlEditor/xmlEditor.aspx"
            dependencies(1) = "~/temp_dev/xmlEditor/xmlEditor.aspx.vb"
            s_fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            s_initialized = True
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    Private Function BuildControlHead() As HtmlHead
        Dim head As New HtmlHead("head")
        Dim parser As IParserAccessor = head
        parser.AddParsedSubObject(New HtmlTitle())
        parser.AddParsedSubObject(New LiteralControl(HeadContent))
        Return head
    End Function

    Private Function BuildControlSm() As ScriptManager
        Dim manager As New ScriptManager()
        Me.sm = manager
        manager.ID = "sm"
        Return manager
    End Function

    Private Function BuildControlRTree() As Telerik.Web.UI.RadTreeView
        Dim tree As New Telerik.Web.UI.RadTreeView()
        Me.rTree = tree
        tree.ApplyStyleSheetSkin(Me)
        tree.ID = "rTree"
        Return tree
    End Function

    Private Function BuildControlHidNodeID() As HiddenField
        Dim field As New HiddenField()
        Me.hid_nodeID = field
        field.ID = "hid_nodeID"
        Return field
    End Function

    Private Function BuildControlHidNodeType() As HiddenField
        Dim field As New HiddenField()
        Me.hid_nodeType = field
        field.ID = "hid_nodeType"
        Return field
    End Function

    Private Function BuildControlBtnSetValue() As Button
        Dim button As New Button()
        Me.btn_setValue = button
        button.ApplyStyleSheetSkin(Me)
        button.ID = "btn_setValue"
        Return button
    End Function

    Private Function BuildControlCboxValueBoolean() As CheckBox
        Dim box As New CheckBox()
        Me.cbox_value_boolean = box
        box.ApplyStyleSheetSkin(Me)
        box.ID = "cbox_value_boolean"
        Return box
    End Function

    Private Function BuildControlTboxValueNumeric() As TextBox
        Dim box As New TextBox()
        Me.tbox_value_numeric = box
        box.ApplyStyleSheetSkin(Me)
        box.ID = "tbox_value_numeric"
        Return box
    End Function

    Private Function BuildControlTboxValueString() As TextBox
        Dim box As New TextBox()
        Me.tbox_value_string = box
        box.ApplyStyleSheetSkin(Me)
        box.ID = "tbox_value_string"
        Return box
    End Function

    Private Function BuildControlTboxValueBinary() As TextBox
        Dim box As New TextBox()
        Me.tbox_value_binary = box
        box.ApplyStyleSheetSkin(Me)
        box.ID = "tbox_value_binary"
        Return box
    End Function

    Private Function BuildControlDivFields() As HtmlGenericControl
        Dim div As New HtmlGenericControl("div")
        Me.div_fields = div
        div.ID = "div_fields"
        Dim parser As IParserAccessor = div
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        parser.AddParsedSubObject(Me.BuildControlCboxValueBoolean())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        parser.AddParsedSubObject(Me.BuildControlTboxValueNumeric())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        parser.AddParsedSubObject(Me.BuildControlTboxValueString())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        parser.AddParsedSubObject(Me.BuildControlTboxValueBinary())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        Return div
    End Function

    Private Function BuildControlDivValue() As HtmlGenericControl
        Dim div As New HtmlGenericControl("div")
        Me.div_value = div
        div.ID = "div_value"
        DirectCast(div, IAttributeAccessor).SetAttribute("class", "div_value")
        Dim parser As IParserAccessor = div
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        parser.AddParsedSubObject(Me.BuildControlHidNodeID())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        parser.AddParsedSubObject(Me.BuildControlHidNodeType())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        parser.AddParsedSubObject(Me.BuildControlBtnSetValue())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        parser.AddParsedSubObject(Me.BuildControlDivFields())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        Return div
    End Function

    Private Function BuildControlForm1() As HtmlForm
        Dim form As New HtmlForm()
        Me.form1 = form
        form.ID = "form1"
        Dim parser As IParserAccessor = form
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        parser.AddParsedSubObject(Me.BuildControlSm())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        parser.AddParsedSubObject(Me.BuildControlRTree())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        parser.AddParsedSubObject(Me.BuildControlDivValue())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Return form
    End Function

    Private Sub BuildControlTree(ctrl As temp_dev_xmleditor_xmleditor_aspx)
        Me.InitializeCulture()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
        parser.AddParsedSubObject(Me.BuildControlHead())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
        parser.AddParsedSubObject(Me.BuildControlForm1())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.BuildControlTree(Me)
        Me.AddWrappedFileDependencies(s_fileDependencies)
    End Sub

    Public Overrides Function GetTypeHashCode() As Integer
        Return -427189231
    End Function

    Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
