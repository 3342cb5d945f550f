' AjaxControlToolkit stand-in: NuGet serves no AjaxControlToolkit package, so this small class
' library gives the pages the one control they use, ModalPopupExtender, with the members that
' their markup sets. It does the real work in the browser: the popup panel stays hidden until
' the page's script shows it through $find(BehaviorID).show(), then shows over the page on a
' background of BackgroundCssClass; the cancel control hides it again.
Imports System.Web
Imports System.Web.UI

Namespace AjaxControlToolkit

    Public Class ModalPopupExtender
        Inherits Control

        Public Property PopupControlID As String
        Public Property CancelControlID As String
        Public Property BackgroundCssClass As String
        Public Property BehaviorID As String

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            Dim popup = TryCast(NamingContainer.FindControl(PopupControlID), WebControls.WebControl)
            If popup IsNot Nothing Then popup.Style("display") = "none"
        End Sub

        Function ClientIdOf(id As String) As String
            Dim found = If(String.IsNullOrEmpty(id), Nothing, NamingContainer.FindControl(id))
            Return If(found Is Nothing, "", found.ClientID)
        End Function

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            Dim behavior = If(String.IsNullOrEmpty(BehaviorID), ClientID, BehaviorID)
            writer.Write("<script type=""text/javascript"">(function () {" &
                "function el(id) { return id ? document.getElementById(id) : null; }" &
                "var ajax = window.Sys && Sys.Component && Sys.Application;" &
                "var b = ajax ? new Sys.Component() : {}; b.popup = el('" & ClientIdOf(PopupControlID) & "'); b.bg = null;" &
                "b.show = function () {" &
                " if (!this.bg) { this.bg = document.createElement('div'); this.bg.className = '" & HttpUtility.JavaScriptStringEncode(BackgroundCssClass) & "';" &
                "  this.bg.style.cssText = 'position:fixed;left:0;top:0;width:100%;height:100%;z-index:10000'; document.body.appendChild(this.bg); }" &
                " var p = this.popup; this.bg.style.display = 'block'; p.style.display = 'block'; p.style.position = 'fixed'; p.style.zIndex = 10001;" &
                " p.style.left = Math.max(0, (window.innerWidth - p.offsetWidth) / 2) + 'px'; p.style.top = Math.max(0, (window.innerHeight - p.offsetHeight) / 2) + 'px'; };" &
                "b.hide = function () { this.popup.style.display = 'none'; if (this.bg) this.bg.style.display = 'none'; };" &
                "var c = el('" & ClientIdOf(CancelControlID) & "'); if (c) c.onclick = function () { b.hide(); return false; };" &
                "var id = '" & HttpUtility.JavaScriptStringEncode(behavior) & "';" &
                "if (ajax) { b.set_id(id); Sys.Application.addComponent(b); }" &
                " else { window.__modalPopups = window.__modalPopups || {}; window.__modalPopups[id] = b;" &
                "  if (!window.$find) window.$find = function (i) { return window.__modalPopups[i]; }; }" &
                "})();</script>")
        End Sub

    End Class

End Namespace
