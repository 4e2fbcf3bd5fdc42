<%@ Page Language="VB" MasterPageFile="~/clienktmaster.master" Title="" EnableEventValidation="false" AutoEventWireup="true" CodeFile="unitedit.aspx.vb" Inherits="ASP.unitedit_aspx"   %>
<asp:Content ID="C1" ContentPlaceHolderID="mainContent" runat="server">

<div runat="server" id="divError" visible="false">
<asp:PlaceHolder ID="phErrors" runat="server" EnableViewState="false">

</asp:PlaceHolder>
</div>

<div runat="server" id="divC1">

<div class="FT"><asp:Checkbox runat="server" EnableViewState="false" ID="ckActive" Text="<%$Resources:Common,FTActive %>" Width="100%" ></asp:Checkbox></div>
<div class="F3Col" style="width:20%;" >
<div class="FTS"><asp:Label EnableViewState="false" ID="Label7" Runat="server" Text="<%$Resources:Common,Unit %>" Width="100%"></asp:Label></div>
<asp:RadComboBox id="cbReplacedByUnitID" EnableViewState="false" runat="server" ShowMoreResultsBox="true" MarkFirstMatch="True" OnItemsRequested="cbReplacedByUnitID_ItemsRequested" Width="100%"  >
</asp:RadComboBox>
</div>

<div class="F3Col" style="width:27%;">
<div class="FTS"><asp:Label EnableViewState="false" ID="Label2" Runat="server" Text="<%$Resources:Common,Serial %>" Width="100%" AssociatedControlID="edSerial"></asp:Label></div>
<asp:TextBox ID="edSerial" runat="server" Width="100%" EnableViewState="false"></asp:TextBox>
</div>

<div class="F3Col" style="width:28%;">
<div class="FTS"><asp:Label EnableViewState="false" ID="Label16" Runat="server" Text="<%$Resources:Common,Description %>" Width="100%" AssociatedControlID="edDescription"></asp:Label></div>
<asp:TextBox ID="edDescription" runat="server" Width="100%" EnableViewState="false"></asp:TextBox>
</div>

<div class="F1Col" style="width:40%;">
<div class="FTS"><asp:LinkButton id="btnUnitModelID" EnableViewState="false" runat="server" Text="<%$Resources:Common,UnitModel %>" Width="100%" OnClick="btnUnitModelID_Click" ></asp:LinkButton></div>
<asp:RadComboBox  id="cbUnitModelID" EnableViewState="false" runat="server" ShowMoreResultsBox="true" MarkFirstMatch="True" OnItemsRequested="cbUnitModelID_ItemsRequested"  Width="100%" >
</asp:RadComboBox>
</div>

<div class="F1Col" style="width:40%;">
<div class="FTS"><asp:Label EnableViewState="false" ID="Label17" Runat="server" Text="<%$Resources:Common,Parent %>" Width="100%"></asp:Label></div>
<asp:RadComboBox  id="cbParentID" runat="server" EnableViewState="false" ShowMoreResultsBox="true" MarkFirstMatch="True" OnItemsRequested="cbParentID_ItemsRequested"  Width="100%" >
</asp:RadComboBox>
</div>

<div class="F1Col" style="width:20%;">
<div class="FTS"><asp:checkbox runat="server" EnableViewState="false" ID="ckUsesBanking" Text="" ></asp:checkbox><asp:Hyperlink EnableViewState="false"  ID="hlUsesBanking" runat="server" Text="" ></asp:Hyperlink></div>
</div>

<div class="F1Col" style="width:20%;">
<div class="FTS"><asp:checkbox runat="server" EnableViewState="false" ID="ckMetered" Text="" ></asp:checkbox><asp:Hyperlink EnableViewState="false"  ID="hlMetered" runat="server" Text="" ></asp:Hyperlink></div>
</div>


<div class="F2Col" style="width:35%;">
<div class="FTS"><asp:Label ID="Label5" Runat="server" Text="<%$Resources:Common,Custom1 %>" Width="100%"></asp:Label></div>
<asp:TextBox ID="edText1" runat="server" Width="100%" EnableViewState="false"></asp:TextBox>
</div>

<div class="F2Col" style="width:35%;">
<div class="FTS"><asp:Label ID="Label4" Runat="server" Text="<%$Resources:Common,Custom2 %>" Width="100%"></asp:Label></div>
<asp:TextBox ID="edText2" runat="server" Width="100%" EnableViewState="false"></asp:TextBox>
</div>

<div class="F2Col" style="width:35%;">
<div class="FTS"><asp:Label ID="Label6" Runat="server" Text="<%$Resources:Common,Custom3 %>" Width="100%"></asp:Label></div>
<asp:TextBox ID="edText3" runat="server" Width="100%" EnableViewState="false"></asp:TextBox>
</div>

<div class="F2Col" style="width:35%;">
<div class="FTS"><asp:Label ID="Label8" Runat="server" Text="<%$Resources:Common,Custom4 %>" Width="100%"></asp:Label></div>
<asp:TextBox ID="edText4" runat="server" Width="100%" EnableViewState="false"></asp:TextBox>
</div>

</div>

<div runat="server" id="divC2">
<div class="FT"><asp:Checkbox runat="server" EnableViewState="false" ID="ckBoughtHere" Text="<%$Resources:Common,UnitBoughtHere %>" Width="100%" ></asp:Checkbox></div>
<div class="F2Col" style="width:50%;">
<div class="FTS"><asp:LinkButton id="btnPurchaseFromID" runat="server" EnableViewState="false" Text="<%$Resources:Common,PurchasedFrom %>" Width="100%"></asp:LinkButton></div>
<asp:RadComboBox  id="cbPurchasedFromID" runat="server" EnableViewState="false" ShowMoreResultsBox="true" MarkFirstMatch="True" OnItemsRequested="cbPurchasedFromID_ItemsRequested"  Width="100%" >
</asp:RadComboBox>
</div>
<div class="F2Col" style="width:33%;">
<div class="FTS"><asp:Label EnableViewState="false" ID="Label1" Runat="server" Text="<%$Resources:Common,PurchasedDate %>" Width="100%"></asp:Label></div>
<telerik:RadDateTimePicker ID="dtPurchasedDate"  runat="server" SharedCalendarID="rc1" SharedTimeViewID="rt1"></telerik:RadDateTimePicker>
</div>
<div class="F2Col" style="width:14%;">
<div class="FTS"><asp:Label EnableViewState="false" ID="Label3" Runat="server" Text="<%$Resources:Common,Receipt %>" Width="100%" AssociatedControlID="edReceiptNumber"></asp:Label></div>
<asp:TextBox ID="edReceiptNumber" runat="server" Width="100%" EnableViewState="false"></asp:TextBox>
</div>

<div class="F2Col" style="width:45%;">
<div class="FTS"><asp:LinkButton id="btnClientID" runat="server" EnableViewState="false" Text="<%$Resources:Common,Client %>" Width="100%"></asp:LinkButton></div>
<asp:RadComboBox  id="cbClientID" runat="server" EnableViewState="false" ShowMoreResultsBox="true" MarkFirstMatch="True" OnItemsRequested="cbClientID_ItemsRequested" Width="100%" >
</asp:RadComboBox>
</div>

<div class="F1Col" style="width:33%;"><asp:checkbox runat="server" ID="ckUnitOverrideWarranty" EnableViewState="false" Width="100%" Text="<%$Resources:Common,UnitOverrideWarranty %>"></asp:checkbox></div>

<div class="F1Col" style="width:33%;"><asp:checkbox runat="server" EnableViewState="false" ID="ckLifeTimeWarranty" Width="100%" Text="<%$Resources:Common,UnitWarrantyLifetime %>"></asp:checkbox></div>

<div class="F1Col" style="width:34%;">
<div class="FTS"><asp:Label EnableViewState="false" ID="Label18" Runat="server" Text="<%$Resources:Common,WarrantyLength %>" Width="100%" AssociatedControlID="edWarrantyLength"></asp:Label><asp:TextBox ID="edWarrantyLength" runat="server" Width="100%" EnableViewState="false"></asp:TextBox></div>
</div>

<div class="FT" style="width:100%;" >
<div class="FTS" style="width:100%;"><asp:Label ID="Label19" Runat="server" Text="<%$Resources:Common,WarrantyTerms %>" Width="100%"></asp:Label></div>
<asp:TextBox id="edWarrantyTerms" EnableViewState="false" runat="server" Width="100%" Rows="10" TextMode="MultiLine" ></asp:TextBox>
</div>
<!-- done banking info -->

</div>

<div runat="server" id="CustomFields">
<asp:PlaceHolder ID="phCustom" runat="server">

</asp:PlaceHolder>
</div>

<div id="divC3">


<telerik:RadTabStrip ID="ts" runat="server" SelectedIndex="1" MultiPageID="mp">
    <Tabs>
        <telerik:RadTab runat="server" ID="tabPhysical" Text="<%$Resources:Common,Physical %>" PageViewID="pvphysical">
        </telerik:RadTab>
        <telerik:RadTab runat="server" ID="tabNotes" Text="<%$Resources:Common,Notes %>" PageViewID="pvnotes">
        </telerik:RadTab>
    </Tabs>
</telerik:RadTabStrip>
<telerik:RadMultiPage ID="mp" runat="server" SelectedIndex="1">
<telerik:RadPageView ID="pvphysical" runat="server">
  
    <!-- Physical Info -->
<div class="divLine" ><asp:Checkbox runat="server" ID="ckUnitHasOwnAddress" Text="<%$Resources:Common,UnitHasOwnAddress %>" EnableViewState="false"></asp:Checkbox></div>

<div class="F2Col" style="width:100%;" >
<div class="FTS" style="width:100%;"><asp:Label EnableViewState="false" ID="Label11" Runat="server" Text="<%$Resources:Common,PDeliveryAddress %>" Width="100%"></asp:Label><asp:TextBox EnableViewState="false" ID="edPDeliveryAddress"  runat="server" Width="100%" TextMode="MultiLine" Rows="4"></asp:TextBox></div>
</div>

<div class="F2Col" style="width:50%;">
<div class="FTS"><asp:Label EnableViewState="false" ID="Label12" Runat="server" Text="<%$Resources:Common,PCity %>" Width="100%"></asp:Label><asp:TextBox ID="edPCity" runat="server" Width="100%" EnableViewState="false"></asp:TextBox></div>
</div>

<div class="F2Col" style="width:50%">
<div class="FTS"><asp:Label EnableViewState="false" ID="Label13" Runat="server" Text="<%$Resources:Common,PStateProv %>" Width="100%"></asp:Label><asp:TextBox EnableViewState="false" ID="edPStateProv"  runat="server" Width="100%"></asp:TextBox></div>
</div>

<div class="F2Col" style="width:25%">
<div class="FTS"><asp:Label EnableViewState="false" ID="Label14" Runat="server" Text="<%$Resources:Common,PPostal %>" Width="100%"></asp:Label><asp:TextBox EnableViewState="false" ID="edPPostal"  runat="server" Width="100%"></asp:TextBox></div>
</div>

<div class="F2Col" style="width:25%">
<div class="FTS"><asp:Label EnableViewState="false" ID="Label15" Runat="server" Text="<%$Resources:Common,PCountry %>" Width="100%"></asp:Label><asp:TextBox EnableViewState="false" ID="edPCountry"  runat="server" Width="100%"></asp:TextBox></div>
</div>

<div class="F2Col" style="width:24%">
<div class="FT"><asp:hyperlink ID="hlPCountryCode" runat="server" Target="_blank" NavigateUrl="~/misc/isocodes.aspx" Width="100%"></asp:hyperlink></div>
<asp:TextBox ID="edPCountryCode" runat="server" Width="100%" MaxLength="2" EnableViewState="false"></asp:TextBox>
</div>
    </telerik:RadPageView>
    <telerik:RadPageView ID="pvnotes" runat="server">
    
<asp:TextBox EnableViewState="false" ID="edNotes" runat="server"  Width="100%" TextMode="MultiLine" Rows="20"></asp:TextBox>
    </telerik:RadPageView>
</telerik:RadMultiPage>

</div>
<telerik:RadTimeView runat="server" ID="rt1">
</telerik:RadTimeView>
<telerik:RadCalendar runat="server" ID="rc1">
</telerik:RadCalendar>

</asp:Content>
