' Extends GridView so that clicks on rows or cells in the browser come back to the server as
' RowClicked and CellClicked events. When EnableRowClick or EnableCellClick is on,
' PrepareControlHierarchy gives each row or cell an onclick script. That script posts back with an
' encoded argument: "rc" plus the row index, or "cc;row;column". On postback, RaisePostBackEvent
' decodes the argument, looks the row and cell up in Rows, and raises the matching event; any
' other argument goes to the base GridView. Handlers for both events are kept in the control's
' Events list under two shared keys.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.ComponentModel.Design
'''<summary>A custom Web Server Grid control that implements row/cell clicked events</summary>
<ToolboxData("<{0}:XGridView ID='XGridView' runat=server></{0}:XGridView>")> _
Public Class XGridView
    Inherits GridView
#Region " Internal Classes"
    ''' <summary>
    ''' Passes the clicked row and its index from RaisePostBackEvent to RowClicked handlers.
    ''' </summary>
    Public Class GridViewRowClickedEventArgs
        Inherits EventArgs
        Private mobjRow As GridViewRow
        Private mintRowIndex As Integer
        Public Sub New(ByVal row As GridViewRow, ByVal index As Integer)
            mobjRow = row
            mintRowIndex = index
        End Sub
        Public ReadOnly Property Row() As GridViewRow
            Get
                Return mobjRow
            End Get
        End Property
        Public ReadOnly Property RowIndex() As Integer
            Get
                Return mintRowIndex
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Passes the clicked cell, its row and the cell's position within that row's Cells to
    ''' CellClicked handlers.
    ''' </summary>
    Public Class GridViewCellClickedEventArgs
        Inherits EventArgs
        Private mobjCell As TableCell
        Private mobjRow As GridViewRow
        Private mintColumnIndex As Integer
        Public Sub New(ByVal Cell As TableCell, ByVal row As GridViewRow, ByVal ColumnIndex As Integer)
            mobjCell = Cell
            mobjRow = row
            mintColumnIndex = ColumnIndex

        End Sub
        Public ReadOnly Property Cell() As TableCell
            Get
                Return mobjCell
            End Get
        End Property
        Public ReadOnly Property Row() As GridViewRow
            Get
                Return mobjRow
            End Get
        End Property
        Public ReadOnly Property ColumnIndex() As Integer
            Get
                Return mintColumnIndex
            End Get
        End Property
    End Class

#End Region

#Region " Member Variables"


#End Region

#Region " Events"
    ''' <summary>
    ''' Each event has its own key into the control's Events list, and the delegates added for that
    ''' event are kept under it.
    ''' </summary>
    Private Shared ReadOnly RowClickedEventKey As New Object()
    Private Shared ReadOnly CellClickedEventKey As New Object()

    Public Custom Event RowClicked As EventHandler(Of GridViewRowClickedEventArgs)
        AddHandler(ByVal value As EventHandler(Of GridViewRowClickedEventArgs))
            Me.Events.AddHandler(RowClickedEventKey, value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler(Of GridViewRowClickedEventArgs))
            Me.Events.RemoveHandler(RowClickedEventKey, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As GridViewRowClickedEventArgs)
            ' TryCast gives Nothing when no handler has been added under this key, so raising the
            ' event then does nothing.
            Dim handler As EventHandler(Of GridViewRowClickedEventArgs) = TryCast(Me.Events(RowClickedEventKey), EventHandler(Of GridViewRowClickedEventArgs))
            If handler IsNot Nothing Then handler.Invoke(sender, e)
        End RaiseEvent
    End Event
    ''' <summary>
    ''' A derived class can override this to act on row clicks; the event is only raised if the
    ''' override calls the base method.
    ''' </summary>
    Protected Overridable Sub OnRowClicked(ByVal e As GridViewRowClickedEventArgs)
        RaiseEvent RowClicked(Me, e)
    End Sub
    Public Custom Event CellClicked As EventHandler(Of GridViewCellClickedEventArgs)
        AddHandler(ByVal value As EventHandler(Of GridViewCellClickedEventArgs))
            Me.Events.AddHandler(CellClickedEventKey, value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler(Of GridViewCellClickedEventArgs))
            Me.Events.RemoveHandler(CellClickedEventKey, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As GridViewCellClickedEventArgs)
            Dim handler As EventHandler(Of GridViewCellClickedEventArgs) = TryCast(Me.Events(CellClickedEventKey), EventHandler(Of GridViewCellClickedEventArgs))
            If handler IsNot Nothing Then handler.Invoke(sender, e)
        End RaiseEvent
    End Event
    Protected Overridable Sub OnCellClicked(ByVal e As GridViewCellClickedEventArgs)
        RaiseEvent CellClicked(Me, e)
    End Sub
#End Region
    


    ''' <summary>
    ''' Decodes arguments built in PrepareControlHierarchy. For example, "rc3" gives Substring(2) =
    ''' "3", so row 3. "cc;2;4" splits into "cc", "2" and "4", so cell 4 of row 2.
    ''' </summary>
    Protected Overrides Sub RaisePostBackEvent(ByVal eventArgument As String)
        If eventArgument.StartsWith("rc") Then
            ' Integer.Parse throws on text that isn't a number. Rows(index) throws if the grid
            ' holds fewer rows on postback than when it rendered.
            Dim index As Integer = Integer.Parse(eventArgument.Substring(2))
            Dim e As New GridViewRowClickedEventArgs(Rows(index), index)
            OnRowClicked(e)
        ElseIf eventArgument.StartsWith("cc") Then
            ' Element 0 is the "cc" tag. Elements 1 and 2 are the row and column indexes, both
            ' looked up in the current Rows.
            Dim values() As String = eventArgument.Split(";"c)
            Dim RowIndex As Integer = CInt(values(1))
            Dim ColIndex As Integer = CInt(values(2))

            Dim e As New GridViewCellClickedEventArgs(Rows(RowIndex).Cells(ColIndex), Rows(RowIndex), ColIndex)
            OnCellClicked(e)
        Else
            ' Any other argument, such as GridView's own paging, sorting or command arguments, is
            ' left to the base class.
            MyBase.RaisePostBackEvent(eventArgument)
        End If

    End Sub
    ''' <summary>
    ''' Stored in ViewState, so the setting persists across postbacks. When it has never been set,
    ''' it reads as False, which matches DefaultValue.
    ''' </summary>
    <DefaultValue(False)> _
    Public Property EnableRowClick() As Boolean
        Get
            Dim temp As Object = ViewState("EnableRowClick")
            If temp Is Nothing Then Return False
            Return CBool(temp)
        End Get
        Set(ByVal Value As Boolean)
            ViewState("EnableRowClick") = Value
        End Set
    End Property
    <DefaultValue(False)> _
    Public Property EnableCellClick() As Boolean
        Get
            Dim temp As Object = ViewState("EnableCellClick")
            If temp Is Nothing Then Return False
            Return CBool(temp)
        End Get
        Set(ByVal Value As Boolean)
            ViewState("EnableCellClick") = Value
        End Set
    End Property
    ''' <summary>
    ''' Calls the base preparation first, then adds click and hover attributes to the rows and cells
    ''' about to render.
    ''' </summary>
    Protected Overrides Sub PrepareControlHierarchy()
        MyBase.PrepareControlHierarchy()

        ' add row click script...
        If EnableRowClick Then
            Dim i As Integer
            For i = 0 To Rows.Count - 1
                ' Built from the row's RowIndex, e.g. "rc0" for the first data row.
                ' RaisePostBackEvent parses it back into an index into Rows.
                Dim eventArgument As String = "rc" & Rows(i).RowIndex.ToString()

                ' GetPostBackEventReference yields a client postback call that targets this
                ' control with the argument, which routes the click back to RaisePostBackEvent.
                Rows(i).Attributes.Add("onclick", Page.ClientScript.GetPostBackEventReference(Me, eventArgument))
                ' The indexer replaces any existing onmouseover value, whereas Add above appends
                ' an onclick attribute.
                Rows(i).Attributes("onmouseover") = "this.style.cursor='hand';this.style.textDecoration='underline';"
                Rows(i).Attributes("onmouseout") = "this.style.textDecoration='none';"
            Next
        End If
        ' When both settings are on, every cell gets its own onclick as well, so a click anywhere
        ' in a cell posts back as a cell click.
        If EnableCellClick Then
            Dim r As Integer
            Dim ci As Integer
            For r = 0 To Rows.Count - 1
                For ci = 0 To Rows(r).Cells.Count - 1
                    ' ci is the cell's position in the row's Cells, which is the position
                    ' RaisePostBackEvent looks up. The click stops at the cell, so a row click script
                    ' can't post back over it.
                    Dim eventArgument As String = "cc;" & Rows(r).RowIndex.ToString() & ";" & ci.ToString()

                    Rows(r).Cells(ci).Attributes.Add("onclick", "event.cancelBubble=true;" & Page.ClientScript.GetPostBackEventReference(Me, eventArgument))
                    Rows(r).Cells(ci).Attributes("onmouseover") = "this.style.cursor='hand';this.style.textDecoration='underline';"
                    Rows(r).Cells(ci).Attributes("onmouseout") = "this.style.textDecoration='none';"
                Next
            Next
        End If

    End Sub

End Class
