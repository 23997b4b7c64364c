Imports System.Globalization
Imports System.Resources

Namespace VestLocalization
    ''' <summary>
    ''' The product's UI texts by key, read from the module's string resource (Strings.resx).
    ''' A key the resource lacks comes back unchanged.
    ''' </summary>
    Public Class ResManager
        Private Shared ReadOnly oResources As New ResourceManager("VestLocalization.Strings", GetType(ResManager).Assembly)

        Public Function GetString(ByVal key As String) As String
            If key Is Nothing Then Return Nothing
            Dim s As String = oResources.GetString(key, GetCurrentCulture())
            Return If(s, key)
        End Function

        ''' <summary>The UI culture; en-US where the system names none (the texts are English).</summary>
        Public Function GetCurrentCulture() As CultureInfo
            If CultureInfo.CurrentUICulture.Name = "" Then Return GetEnCurrentCulture()
            Return CultureInfo.CurrentUICulture
        End Function

        ''' <summary>The culture the code uses for culture-independent upper/lower case.</summary>
        Public Function GetEnCurrentCulture() As CultureInfo
            Return New CultureInfo("en-US")
        End Function

        ''' <summary>
        ''' Sets the text of each control (and its children, tool strip and menu items) for which
        ''' the resource holds a string under the control's AccessibleName, or else its Name.
        ''' Controls without a string keep their text.
        ''' </summary>
        Public Sub UpdateFromResourceFile(ByVal controls As Control.ControlCollection, ByVal formText As String)
            For Each c As Control In controls
                Dim s As String = LookUp(If(String.IsNullOrEmpty(c.AccessibleName), c.Name, c.AccessibleName))
                If s IsNot Nothing Then c.Text = s
                If TypeOf c Is ToolStrip Then UpdateItems(CType(c, ToolStrip).Items)
                UpdateFromResourceFile(c.Controls, formText)
            Next
        End Sub

        Public Sub UpdateContexControls(ByVal menu As ContextMenuStrip)
            If menu IsNot Nothing Then UpdateItems(menu.Items)
        End Sub

        Private Sub UpdateItems(ByVal items As ToolStripItemCollection)
            For Each item As ToolStripItem In items
                Dim s As String = LookUp(If(String.IsNullOrEmpty(item.AccessibleName), item.Name, item.AccessibleName))
                If s IsNot Nothing Then item.Text = s
                If TypeOf item Is ToolStripDropDownItem Then UpdateItems(CType(item, ToolStripDropDownItem).DropDownItems)
            Next
        End Sub

        Private Function LookUp(ByVal key As String) As String
            If String.IsNullOrEmpty(key) Then Return Nothing
            Return oResources.GetString(key, GetCurrentCulture())
        End Function
    End Class
End Namespace

Namespace RenneRo
    ''' <summary>The same ResManager under the name CommonCommandForBuild_Edit.vb and SaveForm.vb use.</summary>
    Public Class ResManager
        Inherits VestLocalization.ResManager
    End Class
End Namespace
