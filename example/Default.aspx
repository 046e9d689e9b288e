<%@ Page Inherits="Example._Default" %>
<%@ Register Assembly="XGridViewGARRALIAControlsWeb" Namespace="XGridView.GARRALIA.Controls.Web" TagPrefix="x" %>
<!DOCTYPE html>
<html>
<head><title>XGridView example</title></head>
<body>
  <form id="Form1" runat="server">
    <p><asp:Label ID="Clicked" runat="server" Text="Click a row or a cell." /></p>
    <h2>Row click, with paging</h2>
    <x:XGridView ID="RowGrid" runat="server" EnableRowClick="true" AllowPaging="true" PageSize="3" />
    <h2>Cell click</h2>
    <x:XGridView ID="CellGrid" runat="server" EnableCellClick="true" />
  </form>
</body>
</html>
