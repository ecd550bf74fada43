' Part of the stand-ins: the small dialog behind Outlook's Select Folder and Redemption's address
' book, a list to choose from with OK and Cancel.
Friend Module PickDialog

    ''' <summary>The indexes of the chosen entries, or Nothing when cancelled.</summary>
    Public Function Show(ByVal title As String, ByVal choices As IEnumerable(Of String), ByVal several As Boolean) As List(Of Integer)
        Using dialog As New Form With {.Text = title, .Width = 420, .Height = 320, .StartPosition = FormStartPosition.CenterScreen}
            Dim list As New ListBox With {.Dock = DockStyle.Fill, .SelectionMode = If(several, SelectionMode.MultiExtended, SelectionMode.One)}
            list.Items.AddRange(choices.ToArray())
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
            Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            buttons.Controls.AddRange({cancel, ok})
            dialog.Controls.AddRange({list, buttons})
            dialog.AcceptButton = ok
            dialog.CancelButton = cancel
            If dialog.ShowDialog() <> DialogResult.OK Then Return Nothing
            Return list.SelectedIndices.Cast(Of Integer)().ToList()
        End Using
    End Function

End Module
