' Builds the theatre patient status table for a TV display page and writes it into a server-side
' div as raw HTML. On first load, Page_Load calls fillGrid. fillGrid takes the hospital code from
' the request or from hospital settings, plus an optional theatre code, and gets a DataTable from
' TVDisplaySystemBLL. It then turns each row into encoded table markup. On postback, the refresh
' button's server click is what runs fillGrid again. Client scripts for fullscreen, page height
' and pagination are registered on every request, and errors are shown through the ShowError
' script and written to the log file.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Cylaza.Sysatro.CAS.Domain
Imports Cylaza.Sysatro.CAS.Core
Imports System.Web.Script.Serialization
Imports System.Web
Partial Public Class TV_TheatreDisplay
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared helper used to register client script on this page and to write exceptions to the log
    ''' file.
    ''' </summary>
    Private _genFun As New GenFunction()
    Private needSound As Boolean = False

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Page.IsPostBack Then '''''''''checks if its post back or not so that logics runs only on first load not post backover code
            Try
                fillGrid() 'refresh the complete information 
            Catch ex As Exception
                ' Logs the method name, the message and the raw URL, and the page still renders
                ' without the table.
                _genFun.AddToLogFile("Method : " &
                            System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " &
                            ex.Message & " Exception Path : " &
                            System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            End Try
        End If
        ' Sits outside the IsPostBack check, so after a refresh click the page again clicks the
        ' fullscreen button and reruns the height and pagination setup.
        _genFun.RunScript(Me, "$('#btnFullscreen').click();setpageheight();", True)
        _genFun.RunScript(Me, "setPageNationTVdisplay();", True)

    End Sub

    Private Sub fillGrid()
        Dim strvar As String = ""
        Dim HoCode As String 'to get the hospitcode
        Dim i As Integer = 0
        Dim _HospitalSettingsDto As HospitalSettingsDto
        Dim _SetBLL As New SettingsBLL
        Dim ThCode As String = ""
        Try
            needSound = False
            Dim TVDisplayBll As New TVDisplaySystemBLL()
            Dim _dtTheatreStatus As DataTable
            _HospitalSettingsDto = _SetBLL.GetHospitalSettings()
            ' Request searches the query string, form, cookies and server variables. Only a
            ' missing key returns Nothing, so a present but empty HoCode stays empty and is not
            ' replaced by the default.
            HoCode = Request("HoCode") 'Getting HospitalCode from Theatredisplay screen
            If HoCode Is Nothing Then
                HoCode = _HospitalSettingsDto.HospitalCode  'setting default Hospitalcode from hospitalsettings table
            End If

            ' Len of Nothing is 0, so a missing or empty ThCode leaves ThCode as "" and that is
            ' what gets passed to the query.
            If Len(Request("ThCode")) > 0 Then
                ThCode = Request("ThCode")
            End If
            _dtTheatreStatus = TVDisplayBll.DisplayTheatreStatus_TV(HoCode, ThCode)  ''Calls Displaytheatre status sp
            ' With no rows the list is emptied and infodiv is not hidden.
            If (_dtTheatreStatus.Rows.Count > 0) Then  'ckecking if there are rows in datatable
                ' The info placeholder is hidden only when there is data to show.
                _genFun.RunScript(Me, "$('#infodiv').hide();", True)
                ' The column widths 15, 33, 20, 20 and 12 add up to 100 percent of the table.
                strvar += "<div id='divTHDisplayList' style='color:black;height:90vh;'>"
                strvar += "<table id='tblThDisplay' style='width:100%;' >"
                strvar += "<thead>"
                strvar += "<tr>"
                strvar += "<th style='width:15%;text-align:left;' ><div class='THphead' >Patient ID</div></th>"
                strvar += "<th style='width:33%;text-align:left;' ><div class='THpNAMEhead THphead' >Patient Name</div></th>"
                strvar += "<th style='width:20%;text-align:left;' ><div class='THphead' >Status</div></th>"
                strvar += "<th style='width:20%;text-align:left;' ><div class='THphead' >Theatre</div></th>"
                strvar += "<th style='width:12%;text-align:left;' ><div class='THphead' >Time</div></th>"
                strvar += "</tr>"
                strvar += "</thead>"
                strvar += "<tbody>"
                ' Each row always gets five td cells, even when a value is DBNull, so the columns
                ' stay aligned and only the inner div is left out.
                For i = 0 To _dtTheatreStatus.Rows.Count - 1 ''using for loop for getting columns from datatable
                    strvar += "<tr>"
                    strvar += "<td>"
                    If Not IsDBNull(_dtTheatreStatus.Rows(i)("PT_NO")) Then
                        strvar += "<div id='THptid' style='' class='THpdetl'>"
                        strvar += HttpUtility.HtmlEncode(_dtTheatreStatus.Rows(i)("PT_NO").ToString())
                        strvar += "</div>"
                    End If
                    strvar += "</td>"
                    strvar += "<td>"
                    If Not IsDBNull(_dtTheatreStatus.Rows(i)("ptname")) Then
                        strvar += "<div id='THptname'  class='THpNAME THpdetl'>"
                        ' Only the exact value "Y" shows SHORTNAME. Any other value, including
                        ' DBNull (which ToString gives as ""), shows the full ptname. Only ptname
                        ' is checked for DBNull here.
                        If _dtTheatreStatus.Rows(i)("tbc_shtname").ToString() <> "Y" Then
                            strvar += HttpUtility.HtmlEncode(_dtTheatreStatus.Rows(i)("ptname").ToString())
                            strvar += "</div>"
                        Else
                            strvar += HttpUtility.HtmlEncode(_dtTheatreStatus.Rows(i)("SHORTNAME").ToString())
                            strvar += "</div>"
                        End If
                    End If
                    strvar += "</td>"
                    strvar += "<td>"
                    If Not IsDBNull(_dtTheatreStatus.Rows(i)("TDC_DISPNAME")) Then
                        ' The status CSS class is "Cls" plus TDC_DESC, so a description of Ready
                        ' gives class ClsReady. It is attribute-encoded before it goes into the
                        ' markup.
                        Dim strsts As String = "Cls" + _dtTheatreStatus.Rows(i)("TDC_DESC").ToString()
                        strvar += "<div id='THdisname'  class='THpdetl " & HttpUtility.HtmlAttributeEncode(strsts) & "'>"
                        strvar += HttpUtility.HtmlEncode(_dtTheatreStatus.Rows(i)("TDC_DISPNAME").ToString())
                        strvar += "</div>"
                    End If
                    strvar += "</td>"
                    strvar += "<td>"
                    If Not IsDBNull(_dtTheatreStatus.Rows(i)("Thc_Desc")) Then
                        strvar += "<div id='theatre'  class='THpdetl'>"
                        strvar += HttpUtility.HtmlEncode(_dtTheatreStatus.Rows(i)("Thc_Desc").ToString())
                        strvar += "</div>"
                    End If
                    strvar += "</td>"

                    strvar += "<td>"
                    If Not IsDBNull(_dtTheatreStatus.Rows(i)("TBD_EDDDATE")) Then
                        strvar += "<div id='theatre'  class='THpdetl'>"
                        ' The value is shown as whatever ToString gives for the column's type,
                        ' under the server's current culture, with no explicit format.
                        strvar += HttpUtility.HtmlEncode(_dtTheatreStatus.Rows(i)("TBD_EDDDATE").ToString())
                        strvar += "</div>"
                    End If
                    strvar += "</td>"
                    strvar += "</tr>"

                    Next
                    strvar += "</tbody>"
                    strvar += "</table>"
                    strvar += "</div>"
                    ' Assigning InnerHtml replaces any earlier content, so each call redraws the
                    ' whole table.
                    divItemSelection.InnerHtml = strvar
            Else
                divItemSelection.InnerHtml = ""
            End If
            ' Runs after both the filled and the empty branch, so the height is recalculated
            ' either way.
            _genFun.RunScript(Me, "setpageheight();", True)
        Catch ex As Exception
            ' JavaScriptStringEncode stops quotes or line breaks in the message from breaking out
            ' of the single-quoted script literal.
            _genFun.RunScript(Me, "ShowError('Error','" + HttpUtility.JavaScriptStringEncode(ex.Message) + "');", False)
            _genFun.AddToLogFile("Method : " &
                    System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " &
                    ex.Message & " Exception Path : " &
                    System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Page_Load skips fillGrid on postback, so this handler is the only path here that rebuilds
    ''' the table after the first load.
    ''' </summary>
    Protected Sub btnrefreshs_ServerClick(sender As Object, e As EventArgs) Handles btnrefreshs.ServerClick
        Try
            fillGrid()
            _genFun.RunScript(Me, "setpageheight();", True)
        Catch ex As Exception
            _genFun.RunScript(Me, "ShowError('Error','" + HttpUtility.JavaScriptStringEncode(ex.Message) + "');", False)
            _genFun.AddToLogFile("Method : " &
                      System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " &
                      ex.Message & " Exception Path : " &
                      System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

End Class
