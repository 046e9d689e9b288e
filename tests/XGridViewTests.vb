Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports Xunit

''' <summary>
''' Each test joins the grid to a Page, binds it to three items, renders it, and hands a postback
''' argument in through IPostBackEventHandler, as ASP.NET does.
''' </summary>
Public Class XGridViewTests
    Private Shared Function NewGrid() As XGridView
        Dim grid As New XGridView()
        grid.ID = "grid"
        ' Rendered outside a page's own Render, the pager's links can't register for event validation.
        Call New Page() With {.EnableEventValidation = False}.Controls.Add(grid)
        Return grid
    End Function

    ''' <summary>Binds and renders the grid and returns its HTML with the attribute quoting undone.</summary>
    Private Shared Function Render(ByVal grid As XGridView) As String
        grid.DataSource = {New With {.Name = "a", .Size = 1}, New With {.Name = "b", .Size = 2}, New With {.Name = "c", .Size = 3}}
        grid.DataBind()
        Dim writer As New StringWriter()
        grid.RenderControl(New HtmlTextWriter(writer))
        Return HttpUtility.HtmlDecode(writer.ToString())
    End Function

    <Fact>
    Public Sub RowClickPostsBackRowIndexAndRaisesRowClicked()
        Dim grid = NewGrid()
        grid.EnableRowClick = True
        Dim html = Render(grid)
        For i As Integer = 0 To 2
            Assert.Contains("<tr onclick=""__doPostBack('grid','rc" & i & "')""", html)
        Next
        Assert.DoesNotContain("<td onclick", html)

        Dim clicked As XGridView.GridViewRowClickedEventArgs = Nothing
        AddHandler grid.RowClicked, Sub(sender, e) clicked = e
        AddHandler grid.CellClicked, Sub(sender, e) Assert.Fail("CellClicked raised")
        CType(grid, IPostBackEventHandler).RaisePostBackEvent("rc1")

        Assert.Equal(1, clicked.RowIndex)
        Assert.Same(grid.Rows(1), clicked.Row)
    End Sub

    <Fact>
    Public Sub CellClickPostsBackRowAndColumnAndRaisesCellClicked()
        Dim grid = NewGrid()
        grid.EnableCellClick = True
        Dim html = Render(grid)
        For r As Integer = 0 To 2
            For c As Integer = 0 To 1
                ' The click stops at the cell, so with EnableRowClick the row's postback can't replace it.
                Assert.Contains("<td onclick=""event.cancelBubble=true;__doPostBack('grid','cc;" & r & ";" & c & "')""", html)
            Next
        Next
        Assert.DoesNotContain("<tr onclick", html)

        Dim clicked As XGridView.GridViewCellClickedEventArgs = Nothing
        AddHandler grid.CellClicked, Sub(sender, e) clicked = e
        AddHandler grid.RowClicked, Sub(sender, e) Assert.Fail("RowClicked raised")
        CType(grid, IPostBackEventHandler).RaisePostBackEvent("cc;2;1")

        Assert.Same(grid.Rows(2), clicked.Row)
        Assert.Same(grid.Rows(2).Cells(1), clicked.Cell)
        Assert.Equal(1, clicked.ColumnIndex)
        Assert.Equal("3", clicked.Cell.Text)
    End Sub

    <Fact>
    Public Sub OtherArgumentsReachTheBaseGrid()
        Dim grid = NewGrid()
        grid.EnableRowClick = True
        grid.EnableCellClick = True
        grid.AllowPaging = True
        grid.PageSize = 2
        Render(grid)

        Dim newPageIndex As Integer = -1
        AddHandler grid.PageIndexChanging, Sub(sender, e) newPageIndex = e.NewPageIndex
        AddHandler grid.RowClicked, Sub(sender, e) Assert.Fail("RowClicked raised")
        AddHandler grid.CellClicked, Sub(sender, e) Assert.Fail("CellClicked raised")
        CType(grid, IPostBackEventHandler).RaisePostBackEvent("Page$2")

        Assert.Equal(1, newPageIndex)
    End Sub

    <Fact>
    Public Sub ClicksAreOffByDefault()
        Dim grid = NewGrid()
        Assert.False(grid.EnableRowClick)
        Assert.False(grid.EnableCellClick)
        Assert.DoesNotContain("onclick", Render(grid))
    End Sub
End Class
