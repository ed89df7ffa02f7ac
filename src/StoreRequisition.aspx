<%@ Page Title="Store Requisition" MasterPageFile="~/Site.master" AutoEventWireup="false" CodeBehind="StoreRequisition.aspx.vb" Inherits="Pharmacy_StoreRequisition" %>
<asp:Content ContentPlaceHolderID="DoctorContentPlaceHolder" runat="server">
    <%-- The panel and the controls that post back through __doPostBack keep AutoID client ids: the UpdatePanel's script
         finds them only under those, and only then makes their postbacks partial. --%>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server" ClientIDMode="AutoID">
        <ContentTemplate>
            From <input type="text" id="txtFromDate" runat="server" />
            To <input type="text" id="txtToDate" runat="server" />
            <asp:ImageButton ID="ImgPendingSearch" runat="server" ImageUrl="~/search.png" AlternateText="Search" />
            <input type="button" id="btnRefresh" runat="server" ClientIDMode="AutoID" value="Refresh" />
            <input type="button" id="btnLoadSumm" runat="server" ClientIDMode="AutoID" value="Load" style="display:none" />
            <input type="button" id="btSave" runat="server" ClientIDMode="Predictable" value="View" style="display:none" />
            <input type="hidden" id="hdnFilter" runat="server" />
            <input type="hidden" id="hdnView" runat="server" />
            <input type="hidden" id="hidReqType" runat="server" />
            <div class="counters">
                <a href="#" data-filter="H">High <span id="divHigReq" runat="server">0</span></a>
                <a href="#" data-filter="L">Low <span id="divLowReq" runat="server">0</span></a>
                <a href="#" data-filter="">Total <span id="divtotReq" runat="server">0</span></a>
            </div>
            <asp:Repeater ID="RptItemDetails" runat="server" ClientIDMode="AutoID">
                <HeaderTemplate>
                    <table id="tblPending">
                        <thead>
                            <tr><th colspan="6"><span id="lblHead" runat="server">Pharmacy</span></th></tr>
                            <tr><th>SR No</th><th>Date</th><th>Item</th><th>Quantity</th><th>Priority</th><th></th></tr>
                        </thead>
                        <tbody>
                </HeaderTemplate>
                <ItemTemplate>
                    <tr><td><%# Eval("[SR_NO]") %></td><td><%# Eval("[SR_DATE]", "{0:dd/MM/yyyy}") %></td><td><%# Eval("[SRD_ITEM]") %></td><td><%# Eval("[SRD_QTY]") %></td><td><%# Eval("[SRD_PRIORITY]") %></td>
                        <td><asp:LinkButton ID="lnkEdit" runat="server" CommandName="EditRow" CommandArgument='<%# Eval("[SR_NO]") %>'>Edit</asp:LinkButton></td></tr>
                </ItemTemplate>
                <FooterTemplate></tbody></table></FooterTemplate>
            </asp:Repeater>
        </ContentTemplate>
    </asp:UpdatePanel>
    <asp:UpdateProgress ID="divLoadMessage" runat="server" AssociatedUpdatePanelID="UpdatePanel1">
        <ProgressTemplate>Loading...</ProgressTemplate>
    </asp:UpdateProgress>
</asp:Content>
