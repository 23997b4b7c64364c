Imports System.ComponentModel
Imports HyDrawCAD_CommonFunction
Imports HyDrawCAD900_Utility

Namespace HyDrawCAD_Settings
    ''' <summary>The HyDraw options dialog: one page of settings, saved when OK is pressed.</summary>
    Public Class CSettings
        ''' <summary>
        ''' Builds a fresh dialog for the chosen section. Each branch supplies the page and a save
        ''' action, and the action runs only on OK; the result is returned to the caller.
        ''' </summary>
        Public Function showOptions(ByVal section As ESettingFormSection) As DialogResult
            ' May be Nothing when no drawing is open; only the Case Else save checks for that.
            Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim resManager As New VestLocalization.ResManager
            Using frm As New Form With {.Text = resManager.GetString("HyDrawOptions"), .Size = New Size(520, 480), .StartPosition = FormStartPosition.CenterScreen,
                                        .FormBorderStyle = FormBorderStyle.FixedDialog, .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Name = "ButtOK"}
                Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Name = "ButtCancel"}
                Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
                ' Right-to-left flow puts Cancel, added first, at the right edge and OK to its
                ' left.
                buttons.Controls.AddRange({cancel, ok})
                ' Enter presses OK and Esc presses Cancel, each closing the dialog with its
                ' DialogResult.
                frm.AcceptButton = ok
                frm.CancelButton = cancel

                Dim page As Control
                Dim save As Action
                Select Case section
                    Case ESettingFormSection.ConnectionLineSetting
                        ' Loaded once. The save closure clears and refills this same object.
                        Dim lines As ConnectionConfig.Connections = New ConnectionConfig().ConnectionLines
                        Dim grid As New DataGridView With {.AllowUserToDeleteRows = False, .Name = "GridConnections"}
                        ' Each name is both the key and the header. Their order must match the
                        ' positions v(0) to v(4) read back in the save action.
                        For Each n As String In {"InternalName", "ConnectionTypeName", "ConnectionLineColor", "LinePattern", "Layer"}
                            grid.Columns.Add(n, n)
                        Next
                        ' Unbound: a row typed into a bound grid's new-row line fails under Mono.
                        For Each t As ConnectionConfig.LineType In lines.ConnectionTypes
                            grid.Rows.Add(t.InternalName, t.ConnectionTypeName, t.ConnectionLineColor, t.LinePattern, t.Layer)
                        Next
                        page = grid
                        ' The list is rebuilt wholesale from the grid, so edited cells replace the
                        ' loaded values.
                        save = Sub()
                                   lines.ConnectionTypes.Clear()
                                   For Each r As DataGridViewRow In grid.Rows
                                       ' CStr on an empty cell gives Nothing, which the
                                       ' IsNullOrEmpty test below absorbs.
                                       Dim v As String() = r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)).ToArray()
                                       ' The new-row placeholder and any row whose InternalName
                                       ' cell is empty are left out of the saved list.
                                       If Not r.IsNewRow AndAlso Not String.IsNullOrEmpty(v(0)) Then lines.ConnectionTypes.Add(New ConnectionConfig.LineType With {.InternalName = v(0), .ConnectionTypeName = v(1), .ConnectionLineColor = v(2), .LinePattern = v(3), .Layer = v(4)})
                                   Next
                                   Call New ConnectionConfig().SaveConnectionLines(lines)
                               End Sub
                    Case ESettingFormSection.ERPDataSetting
                        Dim erp As New ERPSettings
                        ' The PropertyGrid edits the ERPSettings object directly. Save then writes
                        ' its current value back.
                        page = New PropertyGrid With {.SelectedObject = erp, .Name = "GridSettings"}
                        save = AddressOf erp.Save
                    Case ESettingFormSection.QMConnection
                        Dim qm As New QMSettings
                        page = New PropertyGrid With {.SelectedObject = qm, .Name = "GridSettings"}
                        save = AddressOf qm.Save
                    Case Else
                        ' General settings read for the active document, or with doc Nothing when
                        ' none is open.
                        Dim s As Settings = CUtility.ReadData(doc)
                        page = New PropertyGrid With {.SelectedObject = s, .Name = "GridSettings"}
                        save = Sub()
                                   ' Saved once with Nothing, and again for the document when one
                                   ' is open.
                                   CUtility.SaveData(s, Nothing)
                                   If doc IsNot Nothing Then CUtility.SaveData(s, doc)
                               End Sub
                End Select
                ' The page is added before the button strip, so the strip keeps its 36-pixel
                ' height at the bottom and the page fills the rest.
                page.Dock = DockStyle.Fill
                frm.Controls.Add(page)
                frm.Controls.Add(buttons)

                Dim result As DialogResult = frm.ShowDialog()
                ' Cancel or closing the window leaves every setting untouched.
                If result = DialogResult.OK Then save()
                Return result
            End Using
        End Function

        ''' <summary>Where the ERP interface reads its data (registry value ERPDataPath).</summary>
        Public Class ERPSettings
            ''' <summary>
            ''' Read from the registry once, when the object is created for the dialog.
            ''' </summary>
            Public Property ERPDataPath As String = CUtility.RegRead("ERPDataPath", "")

            Public Sub Save()
                CUtility.RegWrite("ERPDataPath", ERPDataPath)
            End Sub
        End Class

        ''' <summary>The quote service login and the MDTools library choice (kept by CUtility).</summary>
        Public Class QMSettings
            ''' <summary>
            ''' The four values are copied in at construction. Edits stay on this object until Save
            ''' copies them back.
            ''' </summary>
            Private ReadOnly oUtility As New CUtility
            Public Property QMUserName As String = oUtility.QMUserName
            ''' <summary>
            ''' Makes the PropertyGrid mask the password as it is typed.
            ''' </summary>
            <PasswordPropertyText(True)>
            Public Property QMPassword As String = oUtility.QMPassword
            Public Property UseMDToolsData As Boolean = oUtility.UseMDToolsData
            Public Property MDToolLibraryPath As String = oUtility.MDToolLibraryPath

            Public Sub Save()
                oUtility.QMUserName = QMUserName
                oUtility.QMPassword = QMPassword
                oUtility.UseMDToolsData = UseMDToolsData
                oUtility.MDToolLibraryPath = MDToolLibraryPath
            End Sub
        End Class
    End Class
End Namespace
