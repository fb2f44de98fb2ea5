<%@ Page Language="VB" AutoEventWireup="false" Inherits="Apps_Reports_SearchHistoryView" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Search History</title>
</head>
<body>
    <form id="form1" runat="server">
        <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" />
        <telerik:RadWindowManager ID="RadWindowManager1" runat="server" />
        <telerik:RadWindow ID="rwPolstFormView" runat="server" />
        <asp:Panel ID="pnlForm" runat="server">
            <h2>Search History</h2>
            <asp:Label ID="lblMessage" runat="server" Visible="false" ForeColor="Red" />
            <p>Last Name: <asp:Label ID="lblLastName" runat="server" />
                First Name: <asp:Label ID="lblFirstName" runat="server" />
                Middle Name: <asp:Label ID="lblMiddleName" runat="server" />
                Registry ID: <asp:Label ID="lblRegistryID" runat="server" /></p>
            <p>Birth Date: <asp:Label ID="lblBirthMonth" runat="server" />/ <asp:Label ID="lblBirthDay" runat="server" />/ <asp:Label ID="lblBirthYear" runat="server" />
                Approximate Age: <asp:Label ID="lblAge" runat="server" />
                SSN: <asp:Label ID="lblSSN" runat="server" />
                Gender: <asp:Label ID="lblGender" runat="server" /></p>
            <p>Address: <asp:Label ID="lblAddress" runat="server" />
                City: <asp:Label ID="lblCity" runat="server" />
                County: <asp:Label ID="lblCounty" runat="server" />
                State: <asp:Label ID="lblState" runat="server" />
                Zip: <asp:Label ID="lblZip" runat="server" /></p>
        </asp:Panel>
        <asp:Panel ID="pnlGrid" runat="server">
            <telerik:RadGrid ID="RadGrid1" runat="server" AutoGenerateColumns="False" AllowPaging="True" PageSize="10">
                <MasterTableView>
                    <Columns>
                        <telerik:GridBoundColumn DataField="registryid" HeaderText="Registry ID" />
                        <telerik:GridBoundColumn DataField="lastname" HeaderText="Last Name" />
                        <telerik:GridBoundColumn DataField="firstname" HeaderText="First Name" />
                        <telerik:GridBoundColumn DataField="birthdate" HeaderText="Date of Birth" DataFormatString="{0:d}" />
                        <telerik:GridTemplateColumn UniqueName="tcView" HeaderText="Form">
                            <ItemTemplate>
                                <asp:HyperLink ID="lnkView" runat="server" Text="View" NavigateUrl='<%# "~/Apps/PolstFormView.aspx?participantid=" & Eval("participantid") & "&polstformid=" & ExtractPolstFormID(Eval("polstformid")) %>' />
                            </ItemTemplate>
                        </telerik:GridTemplateColumn>
                    </Columns>
                </MasterTableView>
            </telerik:RadGrid>
        </asp:Panel>
    </form>
</body>
</html>
