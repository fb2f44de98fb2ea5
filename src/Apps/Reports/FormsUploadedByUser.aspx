<%@ Page Language="VB" AutoEventWireup="false" Inherits="Apps_Reports_FormsUploadedByUser" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Forms Uploaded By User</title>
</head>
<body>
    <form id="form1" runat="server">
        <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" />
        <asp:Panel ID="pnlForm" runat="server">
            <h2>Forms Uploaded By User</h2>
            User: <asp:DropDownList ID="ddlUsers" runat="server" AutoPostBack="true" />
            Days: <asp:TextBox ID="txtDaysToGet" runat="server" Text="30" Columns="4" />
            <asp:Button ID="btnDaysToGet" runat="server" Text="Get Report" />
            <asp:LinkButton ID="ExportToWord" runat="server" Text="Export to Word" />
            <asp:RequiredFieldValidator ID="rfvDaysToGet" runat="server" ControlToValidate="txtDaysToGet" EnableClientScript="false"
                Display="Dynamic" ErrorMessage="Enter the number of days." />
            <asp:RangeValidator ID="rvDaysToGet" runat="server" ControlToValidate="txtDaysToGet" EnableClientScript="false"
                Display="Dynamic" Type="Integer" MinimumValue="1" MaximumValue="3650" ErrorMessage="The days must be a number from 1 to 3650." />
            <br />
            <asp:Label ID="lblMessage" runat="server" Visible="false" ForeColor="Red" />
        </asp:Panel>
        <asp:Panel ID="pnlGrid" runat="server">
            <telerik:RadGrid ID="RadGrid1" runat="server" AutoGenerateColumns="False" PageSize="10" OnItemCreated="RadGrid1_ItemCreated">
                <MasterTableView>
                    <Columns>
                        <telerik:GridTemplateColumn UniqueName="tcUsername" DataField="fullname" HeaderText="Uploaded By">
                            <ItemTemplate><%# Eval("fullname") %></ItemTemplate>
                            <FooterTemplate>Forms uploaded by <%# ddlUsers.SelectedItem.Text %> in the last <%# txtDaysToGet.Text %> days</FooterTemplate>
                        </telerik:GridTemplateColumn>
                        <telerik:GridBoundColumn DataField="registryid" HeaderText="Registry ID" />
                        <telerik:GridBoundColumn DataField="uploaddate" HeaderText="Date Uploaded" DataFormatString="{0:d}" />
                        <telerik:GridBoundColumn DataField="uploadfilename" HeaderText="File" />
                    </Columns>
                </MasterTableView>
            </telerik:RadGrid>
        </asp:Panel>
    </form>
</body>
</html>
