<%@ Page Language="VB" AutoEventWireup="false" CodeFile="TVFullScreen.aspx.vb" Inherits="DisplaySystem_TVFullScreen" %>

<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title></title>

    <!--<meta http-equiv="refresh" content="900">-->
    <link href="css/style.css" rel="stylesheet" type="text/css" />
    <link rel="shortcut icon" href="Img/favicon.ico" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet" />
    <script type="text/javascript" src="../jqueryui/js/jquery.dataTables.js"></script>
    <script src="../jqueryui/js/Clock_Plug_in.min.js" type="text/javascript"></script>
    <link href="../jqueryui/css/ClockStyle.css" rel="stylesheet" type="text/css" />
    <script src="js/jquery.tickerNews.min.js" type="text/javascript"></script>
    <link href="js/style.css" rel="stylesheet" type="text/css" />
    <link href="js/theme.css" rel="stylesheet" type="text/css" />
    <%: Request("type") %>
</head>
<body onload="TriggerClick();">
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManger1" runat="server">
    </asp:ScriptManager>
    <input type="button" id="btnFullscreen" class="NewButton" style="display: none;"
        value="TEST" />
    <div id="divtimespan" style="display: none;">
    </div>
    <div id="ShowDiv" style="overflow: hidden;" class="SummaryDiv">
        <div class="divHead" id="divhead" runat="server">
            <div style="float: left;">
                <img src="../img/HospitalLogo.png" class="HeaderLogo" />
            </div>
            <div id="divTitle" runat="server">
                Queue Management System
            </div>
            <asp:UpdatePanel ID="UpdatePanel2" runat="server" UpdateMode="Conditional">
                <ContentTemplate>
            <div id="divTime" style="">
                <span id="spnServerDate" class="ServerDate" style="font-size: 16px; padding-right: 10px;">
                </span>
            </div>
            </ContentTemplate>
            </asp:UpdatePanel>
        </div>
        <div style="margin-bottom: 0px;" class="clear">
        </div>
        <asp:UpdateProgress ID="UpdateProgess1" runat="server">
            <ProgressTemplate>
                <!--  <div class="divLoadStatus">
                 Processing.. Please Wait...  

                </div>-->
            </ProgressTemplate>
        </asp:UpdateProgress>
        <input type="hidden" id="txtslnos" runat="server" />
        <div id="MedTable" runat="server" class="InnTable" style="padding: 0px; overflow: hidden;
            width: 100%; height: 100vh;">
            <asp:UpdatePanel ID="updPanel1" runat="server" UpdateMode="Conditional">
                <ContentTemplate>
                    <div id="divItemSelection" runat="server" class="LGBorder" style="height: 500px;
                        overflow: none; margin-right: 10px; margin-left: 5px; margin-top: 1%;
                        border: none;">
                    </div>
                    <input type="button" id="btnrefreshs" runat="server" style="display: none;" />
                    
                    <input type="hidden" id="txtmsgslno" runat="server" />
                    <input type="hidden" id="txtvdeoslno" runat="server" />
                    <input type="hidden" id="prvNRToken" runat="server" />
                    <input type="hidden" id="prvRVToken" runat="server" />
                    <input type="hidden" id="prvBRToken" runat="server" />
                    <input type="hidden" id="PCN_SLNO" runat="server" />
                    <input type="hidden" id="prvPtid" runat="server" />
                    <input type="hidden" id="hdnvideoheight" runat="server" />
                    <input type="hidden" id="hdnvideowidth" runat="server" />
                    <input type="hidden" id="hdnfontperc" runat="server" />
                    <input type="hidden" id="hdnvideopos" runat="server" />
                    <input type="hidden" id="hdnvideodispyn" runat="server" />
                    <input type="hidden" id="hdnscrollnews" runat="server" />
                    <input type="hidden" id="hdnnewsduration" runat="server" />
                    <input type="hidden" id="hdndrleaveduration" runat="server" />
                    <input type="hidden" id="hdnOldMsg" runat="server" />
                    <input type="hidden" id="hdnNewMsg" runat="server" />
                    <input type="hidden" id="hdnCallTime" runat="server" />
                    <input type="hidden" id="hdnPcnSlno" runat="server" />
                    <input type="hidden" id="hdnPtno" runat="server" />
                    <div class="cssNoContent" id="infodiv" runat="server" style="margin-top: 59px; display: none">
                        <!--  No Token Found ! -->
                    </div>
                </ContentTemplate>
            </asp:UpdatePanel>
            <div id="mediaWindow" runat="server" class="LGBorder mwindow" style="border: none;
                overflow: hidden;">
            </div>
        </div>
    </div>
    <asp:UpdatePanel ID="uplDetail" runat="server" UpdateMode="Conditional">
        <ContentTemplate>
            <asp:PlaceHolder ID="plhldr" runat="server"><div style="width: 100%;" class="TickerNews theme2" id="divScroller" runat="server">
                    <div class="ti_wrapper">
                        <div class="ti_slide">
                            <div class="ti_content">
                                <div id="divData" runat="server" class=" ti_news">
                                </div>
                            </div>
                        </div>
                    </div>
                </div></asp:PlaceHolder>
        </ContentTemplate>
    </asp:UpdatePanel>
   
   <asp:UpdatePanel ID="UpdatePanel1News" runat="server">
        <ContentTemplate>
        <div style="width: 100%;" class="TickerNews theme2" id="divScroller1" runat="server">
                    <div class="ti_wrapper">
                        <div class="ti_slide">
                            <div class="ti_content">
                                <div id="divData1" runat="server" class=" ti_news">
                                </div>
                            </div>
                        </div>
                    </div>
                </div>
         </ContentTemplate>
    </asp:UpdatePanel>
    <asp:UpdatePanel ID="UpdatePanle1token" runat="server">
        <ContentTemplate>
      
     <div id="Audiotokendiv" runat="server" style="display:none;">       
     <input type="text" id="VText" runat="server" style="width:200px;">      
     <select id="voiceSelect">     
      <option data-lang="en-GB" data-name="Microsoft Hazel Desktop - English (Great Britain)">Google English</option>
     </select> 
     <button id="btn">Speak</button>
       </div>
       </ContentTemplate>
    </asp:UpdatePanel>
    </form>
   <div id="AudioDiv" runat="server">
        <audio class="audioDemo" autoplay>
<source src="../tv/Audio/Alert.wav" type="audio/wav">
        Your browser does not support the audio element. </audio>
    </div>
</body>
</html>
