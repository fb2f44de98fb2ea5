<%@ Page Language="VB" AutoEventWireup="false" Inherits="Apps_Reports_RegistrantByStatus" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Registrants By Status</title>
</head>
<body>
    <form id="form1" runat="server">
        <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" />
        <telerik:RadWindowManager ID="RadWindowManager1" runat="server" />
        <telerik:RadWindow ID="rwEditRegistrant" runat="server" />
        <asp:Panel ID="pnlForm" runat="server">
            <h2>Registrants By Status</h2>
            <asp:RadioButtonList ID="rblStatusOptions" runat="server" AutoPostBack="true" RepeatDirection="Horizontal" />
            <asp:LinkButton ID="ExportToWord" runat="server" Text="Export to Word" />
            <br />
            <asp:Label ID="lblMessage" runat="server" Visible="false" ForeColor="Red" />
        </asp:Panel>
        <asp:Panel ID="pnlGrid" runat="server">
            <telerik:RadGrid ID="RadGrid1" runat="server" AutoGenerateColumns="False" PageSize="10" OnItemCreated="RadGrid1_ItemCreated">
                <MasterTableView>
                    <Columns>
                        <telerik:GridTemplateColumn UniqueName="tcRegistryID" DataField="registryid" HeaderText="Registry ID">
                            <ItemTemplate><%# Eval("registryid") %></ItemTemplate>
                            <FooterTemplate>Registrants by status: <%# rblStatusOptions.SelectedItem.Text %></FooterTemplate>
                        </telerik:GridTemplateColumn>
                        <telerik:GridBoundColumn DataField="lastname" HeaderText="Last Name" />
                        <telerik:GridBoundColumn DataField="firstname" HeaderText="First Name" />
                        <telerik:GridBoundColumn DataField="rformstatus" HeaderText="Form Status" />
                        <telerik:GridBoundColumn DataField="createdate" HeaderText="Date Created" DataFormatString="{0:d}" />
                        <telerik:GridTemplateColumn UniqueName="tcView" HeaderText="View">
                            <ItemTemplate>
                                <asp:LinkButton ID="btnlView" runat="server" Text="View" OnClick="btnlView_Click"
                                    CommandArgument='<%# Eval("participantid") %>' CommandName='<%# Eval("polstformid") %>' />
                            </ItemTemplate>
                        </telerik:GridTemplateColumn>
                    </Columns>
                </MasterTableView>
            </telerik:RadGrid>
        </asp:Panel>
    </form>
</body>
</html>
