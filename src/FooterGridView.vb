Imports System.Web.UI.WebControls

''' <summary>
''' A GridView whose footer row stays as the page code leaves it. Mono's GridView sets the footer
''' row's visibility from ShowFooter while rendering, which would undo FooterRow.Visible set by
''' the Users and Category pages (the add row hidden after each bind, shown by Add).
''' </summary>
Public Class FooterGridView
    Inherits GridView

    Protected Overrides Sub PrepareControlHierarchy()
        Dim footerVisible = FooterRow IsNot Nothing AndAlso FooterRow.Visible
        MyBase.PrepareControlHierarchy()
        If FooterRow IsNot Nothing Then FooterRow.Visible = footerVisible AndAlso ShowFooter
    End Sub

End Class
