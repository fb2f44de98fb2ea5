<%@ Page Language="VB" AutoEventWireup="false" Inherits="Apps_SearchHistoryByUser" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Search History By User</title>
</head>
<body>
    <form id="form1" runat="server">
        <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" />
        <asp:Panel ID="pnlForm" runat="server">
            <h2>Search History By User</h2>
            User: <asp:DropDownList ID="ddlUsers" runat="server" AutoPostBack="true" />
            Days: <asp:TextBox ID="txtDaysToGet" runat="server" Text="30" Columns="4" />
            <asp:Button ID="btnDaysToGet" runat="server" Text="Get Searches" />
            <asp:RequiredFieldValidator ID="rfvDaysToGet" runat="server" ControlToValidate="txtDaysToGet" EnableClientScript="false"
                Display="Dynamic" ErrorMessage="Enter the number of days." />
            <asp:RangeValidator ID="rvDaysToGet" runat="server" ControlToValidate="txtDaysToGet" EnableClientScript="false"
                Display="Dynamic" Type="Integer" MinimumValue="1" MaximumValue="3650" ErrorMessage="The days must be a number from 1 to 3650." />
            <br />
            <asp:Label ID="lblMessage" runat="server" Visible="false" ForeColor="Red" />
        </asp:Panel>
        <telerik:RadGrid ID="RadGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10">
            <MasterTableView>
                <Columns>
                    <telerik:GridBoundColumn DataField="searchdate" HeaderText="Searched On" DataFormatString="{0:g}" />
                    <telerik:GridBoundColumn DataField="lastname" HeaderText="Last Name" />
                    <telerik:GridBoundColumn DataField="firstname" HeaderText="First Name" />
                    <telerik:GridBoundColumn DataField="registryid" HeaderText="Registry ID" />
                    <telerik:GridTemplateColumn UniqueName="tcView" HeaderText="View">
                        <ItemTemplate>
                            <asp:LinkButton ID="btnlView" runat="server" Text="View" OnClick="btnlView_Click" CommandArgument='<%# Eval("shid") %>' />
                        </ItemTemplate>
                    </telerik:GridTemplateColumn>
                </Columns>
            </MasterTableView>
        </telerik:RadGrid>
    </form>
</body>
</html>
