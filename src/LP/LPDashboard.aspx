<%@ Page Language="VB" MasterPageFile="~/LP/LabPortal.master" AutoEventWireup="false"
    CodeBehind="LPDashboard.aspx.vb" Inherits="LP_LPDashboard" EnableEventValidation="false" %>

<asp:Content ID="Content1" ContentPlaceHolderID="head" runat="Server">
    <script type="text/javascript" src="../js/jquery.jqplot.js"> </script>
    <script type="text/javascript" src="../js/jqplot.pieRenderer.min.js"> </script>
    <script type="text/javascript" src="../js/jqplot.barRenderer.min.js"> </script>
    <script type="text/javascript" src="../js/jqplot.categoryAxisRenderer.min.js"> </script>
    <script type="text/javascript" src="../js/jqplot.pointLabels.min.js"> </script>
    <script type="text/javascript" src="../js/jqplot.canvasAxisTickRenderer.min.js"> </script>
    <script type="text/javascript" src="../js/jqplot.canvasAxisLabelRenderer.min.js"> </script>
    <script type="text/javascript" src="../js/jqplot.canvasTextRenderer.min.js"> </script>
    <link rel="stylesheet" href="../css/jquery.jqplot.min.css" />
    <script type="text/javascript" src="../js/jqplot.enhancedLegendRenderer.min.js"> </script>
    <script type="text/javascript" src="../js/jqplot.cursor.min.js"> </script>
    <script type="text/javascript" src="../js/jqplot.dateAxisRenderer.js"> </script> 
     <link rel="stylesheet" type="text/css" href="../css/jquery.qtip.min.css" />
     <script type="text/javascript" src="../js/jquery.qtip.min.js"></script>
    <script type="text/javascript">
        // Fills the summary labels: total, ready, printed, pending, requests.
        function LoadCount(total, ready, printed, pending, requests) {
            $('#LBLTotalCount').text(total);
            $('#LBLResultRdy').text(ready);
            $('#LBLResultPrint').text(printed);
            $('#LBLResultPending').text(pending);
            $('#LBLPendingProceduresCount').text(requests);
        }
    </script>

</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="Server">
   
    <asp:UpdatePanel ID="Body" runat="server">
        <ContentTemplate>
            <div id="DivGraph2" runat="server" class="LGShadow AddDivLP MR30 DivDisplay">
                    
            </div>


            <div id="DivGraph3" runat="server" class="LGShadow AddDivLP MR30 DivDisplay">
            </div>

            <div id="DivGraph4" runat="server" class="LGShadow AddDivLP MR30 DivDisplay">
           
            </div>

            <div id="DivSummary" runat="server">
                <div class='SummaryMain'>                                         
                    	 
                </div>            
            </div>
            
            <input type="hidden" id="hidSelectedDate" runat="server" />   
           <asp:Button ID="TempButton" style="display:none;" runat="server" OnClick="TempButton_Click" />                
        </ContentTemplate>
    </asp:UpdatePanel>

</asp:Content>
