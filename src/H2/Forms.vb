Namespace Global.H2

#Region "パラメータ画面"
Public Class PrmForm
    Inherits Form
    ''' <summary>
    ''' Users can't add rows, so grid rows stay one-to-one with the dictionary keys that the
    ''' write-back uses.
    ''' </summary>
    Private ReadOnly m_Grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .RowHeadersVisible = False,
        .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}

    ' OK なら値を sdicPrm に戻す. view は読み取り専用.
    Public Shared Function Run(title As String, sdicPrm As Scripting.Dictionary, Optional view As Boolean = False) As Boolean
        ' The form is disposed when Run returns, after its values have been copied out.
        Using f As New PrmForm
            With f.m_Grid
                .Columns.Add("Name", "項目")
                .Columns.Add("Value", "値")
                ' Column 0 holds the keys the write-back indexes by, so it stays read-only even
                ' when the values are editable.
                .Columns(0).ReadOnly = True
                .ReadOnly = view
                For Each k In sdicPrm.Keys
                    .Rows.Add(k, sdicPrm(k))
                Next
            End With
            ' Cancel or closing the window returns False and leaves sdicPrm untouched.
            If Not FormParts.Open(f, title, f.m_Grid) Then Return False
            ' This commits a cell still being edited when OK is pressed; without it the last typed
            ' value would be lost.
            f.m_Grid.EndEdit()
            If Not view Then
                For Each r As DataGridViewRow In f.m_Grid.Rows
                    ' Each row is written back under its key, so every shown value is stored
                    ' again, whether changed or not.
                    sdicPrm(r.Cells(0).Value) = r.Cells(1).Value
                Next
            End If
            Return True
        End Using
    End Function
End Class
#End Region

#Region "一覧選択画面"
Public Class ListForm
    Inherits Form
    Private ReadOnly m_List As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .HideSelection = False}

    Public Shared Function Run(title As String, sdicPrm As Scripting.Dictionary, multi As Boolean) As Integer()
        Using f As New ListForm
            With f.m_List
                ' When multi is False, only one row can be selected.
                .MultiSelect = multi
                .Columns.Add("キー", 60)
                .Columns.Add("名称", 300)
                For Each k In sdicPrm.Keys
                    .Items.Add(New ListViewItem({CStr(k), CStr(sdicPrm(k))}))
                Next
            End With
            ' Cancel gives an empty array, never Nothing.
            If Not FormParts.Open(f, title, f.m_List) Then Return New Integer() {}
            ' Returns the keys of the selected rows in list order, converted from their text with
            ' CInt, so keys must be numeric text; choosing key 3 gives {3}.
            Return (From i As ListViewItem In f.m_List.Items Where i.Selected Select CInt(i.Text)).ToArray()
        End Using
    End Function
End Class
#End Region

#Region "共通部品"
Friend Module FormParts
    ''' <summary>
    ''' Adds an OK/Cancel bar below body and shows f modally. The result is True only when OK closed
    ''' the dialog.
    ''' </summary>
    Friend Function Open(f As Form, title As String, body As Control) As Boolean
        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Dim cancel As New Button With {.Text = "キャンセル", .DialogResult = DialogResult.Cancel}
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
        ' RightToLeft flow puts cancel at the right edge and OK just left of it.
        bar.Controls.AddRange({cancel, ok})
        ' body is added first so that docking places the bottom bar first, and the filled body
        ' takes only the space left above it.
        f.Controls.AddRange({body, bar})
        f.Text = title
        ' Enter presses OK and Esc presses Cancel.
        f.AcceptButton = ok
        f.CancelButton = cancel
        f.StartPosition = FormStartPosition.CenterScreen
        Return f.ShowDialog() = DialogResult.OK
    End Function
End Module
#End Region

End Namespace
