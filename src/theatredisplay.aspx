<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="theatredisplay.aspx.vb" Inherits="TV_TheatreDisplay" %>
<!DOCTYPE html>
<html>
<head>
    <title>Theatre Status</title>
    <link href="Content/theatredisplay.css" rel="stylesheet" />
    <script src="/javascript/jquery/jquery.min.js"></script>
    <script src="Scripts/theatredisplay.js"></script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManger1" runat="server" />
        <div id="divhead" runat="server"><span id="btnFullscreen" >Full screen</span>Theatre Status</div>
        <asp:UpdateProgress ID="UpdateProgess1" runat="server" AssociatedUpdatePanelID="updPanel1">
            <ProgressTemplate><div class="loading">Loading&hellip;</div></ProgressTemplate>
        </asp:UpdateProgress>
        <asp:UpdatePanel ID="updPanel1" runat="server">
            <ContentTemplate>
                <div id="StatusTable" runat="server">
                    <div id="infodiv" runat="server">No patients in theatre.</div>
                    <div id="divItemSelection" runat="server"></div>
                    <input type="button" id="btnrefreshs" runat="server" value="Refresh" />
                </div>
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
