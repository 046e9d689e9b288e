Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports XGridView.GARRALIA.Controls

''' <summary>Code-behind of Default.aspx: binds both grids and shows what was clicked in the Label.</summary>
Public Class _Default
    Inherits Page

    Protected Clicked As Label
    ' Events are wired here with Handles: markup On... attributes name the event args' type in a way
    ' that Mono's page compiler can't resolve, since the class shares its name with the namespace's root.
    Protected WithEvents RowGrid As Web.XGridView
    Protected WithEvents CellGrid As Web.XGridView

    Private Shared ReadOnly Fruits() As Object = {
        New With {.Name = "Apple", .Price = 1.2D}, New With {.Name = "Banana", .Price = 0.5D},
        New With {.Name = "Cherry", .Price = 4D}, New With {.Name = "Date", .Price = 3.1D},
        New With {.Name = "Elderberry", .Price = 2.7D}, New With {.Name = "Fig", .Price = 2.2D}}

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Bind(RowGrid)
            Bind(CellGrid)
        End If
    End Sub

    Private Shared Sub Bind(ByVal grid As Web.XGridView)
        grid.DataSource = Fruits
        grid.DataBind()
    End Sub

    Protected Sub RowGrid_PageIndexChanging(ByVal sender As Object, ByVal e As GridViewPageEventArgs) Handles RowGrid.PageIndexChanging
        RowGrid.PageIndex = e.NewPageIndex
        Bind(RowGrid)
    End Sub

    Protected Sub RowGrid_RowClicked(ByVal sender As Object, ByVal e As Web.XGridView.GridViewRowClickedEventArgs) Handles RowGrid.RowClicked
        Clicked.Text = "Row " & e.RowIndex & ": " & e.Row.Cells(0).Text & ", " & e.Row.Cells(1).Text
    End Sub

    Protected Sub CellGrid_CellClicked(ByVal sender As Object, ByVal e As Web.XGridView.GridViewCellClickedEventArgs) Handles CellGrid.CellClicked
        Clicked.Text = "Cell row " & e.Row.RowIndex & ", column " & e.ColumnIndex & ": " & e.Cell.Text
    End Sub
End Class
