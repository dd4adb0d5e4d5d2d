Public Class frmSelectCompany

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        mDataView = New DataView()
        mDataAdapter = Addin.IfDb.GetAdapter("SELECT comp_id, name FROM company ORDER BY name")
        mDataAdapter.TableMappings.AddRange(New System.Data.Common.DataTableMapping() {New System.Data.Common.DataTableMapping("Table", "company", New System.Data.Common.DataColumnMapping() {New System.Data.Common.DataColumnMapping("name", "name")})})

    End Sub

    Dim WithEvents mDataView As DataView
    Dim mDataAdapter As System.Data.OleDb.OleDbDataAdapter

    Private Sub frmSelectCompany_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mDataView.Table = New DataTable("companies")
        ' Rows added here raise ListChanged, the only place the list box is filled.
        mDataAdapter.Fill(mDataView.Table)
    End Sub

    Private Sub mDataView_ListChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles mDataView.ListChanged
        Cursor.Current = Cursors.WaitCursor
        With lstCompanies.Items
            .Clear()
            Dim i As Integer
            For i = 0 To mDataView.Count - 1
                ' Item(1) is the name column; comp_id at index 0 is not listed.
                .Add(mDataView(i).Item(1))
            Next
        End With
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub txtQuery_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQuery.TextChanged
        ' Doubling quotes keeps a name like O'Neil inside the literal, and bracketing keeps a typed
        ' bracket or wildcard a plain character. The trailing * makes a prefix match, so "ab"
        ' gives name LIKE 'ab*' and empty text matches every row.
        mDataView.RowFilter = "name LIKE '" & System.Text.RegularExpressions.Regex.Replace(txtQuery.Text.Replace("'", "''"), "[\[\]*%]", "[$0]") & "*'"
    End Sub

    Private Sub lstCompanies_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCompanies.DoubleClick
    End Sub
End Class
