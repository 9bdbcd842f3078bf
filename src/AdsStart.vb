Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Data.SqlClient
Imports System.Net

Public Class AdsStart
    ''' <summary>
    ''' Filled only by getRemoteLocation from the downloaded config, so GetImgFileName must run
    ''' after it; before that the connection string is empty, the open fails inside its Try, and the
    ''' lookup returns "".
    ''' </summary>
    Dim strdbConn As String = ""

    ''' <summary>
    ''' The remote server is chosen first by probing for default.html, which also loads strdbConn
    ''' for the location lookup. An ad file is used only if the lookup finds one and the chosen
    ''' server answers for it; otherwise default.html is kept. With no network or no answering
    ''' server, the local img\default.html under the startup folder is shown.
    ''' </summary>
    Private Sub AdsStart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim blnInternet As Boolean = False
        Dim strImgFileName As String = "default.html"
        Dim strRemoteLoc As String = ""
        Dim strLocalLoc As String
        Dim strUrl As String = ""

        blnInternet = CheckInternet()
        strLocalLoc = Application.StartupPath
        If blnInternet Then
            Dim strLocation As String = GetInternalConfig()
            strRemoteLoc = getRemoteLocation(strImgFileName)
            If strLocation <> "" Then
                strImgFileName = GetImgFileName(strLocation)
                ' When no server answered, strRemoteLoc is "", so CheckURL gets a bare file name,
                ' cannot build a request, and returns False, keeping default.html.
                If strImgFileName = "" OrElse Not CheckURL(strRemoteLoc & strImgFileName) Then
                    strImgFileName = "default.html"
                End If
            End If

            If strRemoteLoc = "" Then
                strUrl = strLocalLoc & "\img\default.html"
            Else
                strUrl = strRemoteLoc & strImgFileName
            End If
            WebBrowser1.Navigate(strUrl)
        Else
            strUrl = strLocalLoc & "\img\default.html"
            WebBrowser1.Navigate(strUrl)
        End If

    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        WebBrowser1.ShowPrintDialog()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' IsAvailable only reports that some network connection is up, not that the config host is
    ''' reachable, so later remote calls can still fail and rely on their own Catch blocks.
    ''' </summary>
    Function CheckInternet() As Boolean
        Dim result As Boolean
        If My.Computer.Network.IsAvailable Then
            result = True
        Else
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Reads the Loc key from the User section of the ini file in the startup folder; any exception
    ''' leaves the result "". Index 1 is used because ReadINIFile starts its loop at 1.
    ''' </summary>
    Function GetInternalConfig() As String
        Dim strLocation As String

        strLocation = ""
        Try
            Dim KeyName(2) As String
            Dim KeyValue(2) As String

            KeyName(1) = "Loc"
            ReadINIFile(Application.StartupPath & "\fenvelixav.ini", "User", KeyName, KeyValue)
            strLocation = KeyValue(1)
        Catch ex As Exception

        End Try
        Return strLocation
    End Function

    ''' <summary>
    ''' Returns the first of four server base URLs, tried in order, that answers for imgfilename;
    ''' Exit Try skips the remaining probes. If several COMMON elements exist, the last one's
    ''' attributes win. A missing attribute throws inside the Try, so the result stays "".
    ''' </summary>
    Function getRemoteLocation(ByVal imgfilename As String) As String
        Dim strurl As String
        Dim xmldoc As XmlDocument
        Dim xmlnodes As XmlNodeList
        Dim strConfigUrl As String

        strurl = ""
        Try
            Dim strImgServer, strImgServer1, strImgServer2, strImgServer3 As String
            Dim objNode As XmlNode
            strImgServer = ""
            strImgServer1 = ""
            strImgServer2 = ""
            strImgServer3 = ""
            strConfigUrl = "http://www.avvendor.example/free-av/cavconfig.xml"
            xmldoc = New XmlDocument()
            Dim settings As New XmlReaderSettings()
            ' Ignore lets a document that declares a DTD load without processing it, instead of
            ' being rejected.
            settings.DtdProcessing = DtdProcessing.Ignore
            Using reader As XmlReader = XmlReader.Create(strConfigUrl, settings)
                xmldoc.Load(reader)
            End Using
            xmlnodes = xmldoc.DocumentElement.GetElementsByTagName("COMMON")
            For Each objNode In xmlnodes
                strdbConn = objNode.Attributes("SQLCLIENTConn").Value
                strImgServer = objNode.Attributes("CFAV_IMGSERVER").Value
                strImgServer1 = objNode.Attributes("CFAV_IMGSERVER1").Value
                strImgServer2 = objNode.Attributes("CFAV_IMGSERVER2").Value
                strImgServer3 = objNode.Attributes("CFAV_IMGSERVER3").Value
            Next
            If CheckURL(strImgServer & imgfilename) Then
                strurl = strImgServer
                Exit Try
            End If
            If CheckURL(strImgServer1 & imgfilename) Then
                strurl = strImgServer1
                Exit Try
            End If
            If CheckURL(strImgServer2 & imgfilename) Then
                strurl = strImgServer2
                Exit Try
            End If
            If CheckURL(strImgServer3 & imgfilename) Then
                strurl = strImgServer3
                Exit Try
            End If
        Catch ex As Exception

        End Try
        Return strurl
    End Function

    ''' <summary>
    ''' The query is parameterized and returns the third column (index 2) of the last row read. No
    ''' matching row or any error gives "", and Finally closes the connection in every case.
    ''' </summary>
    Function GetImgFileName(ByVal countryname As String) As String
        Dim retvalue As String
        Dim da As SqlDataReader
        Dim dc As SqlCommand
        Dim cn As SqlConnection
        Dim sSPSQL As String

        retvalue = ""

        cn = New SqlConnection(strdbConn)

        Try
            cn.Open()

            sSPSQL = "SELECT * FROM cav_adsbylocation where country_name = @country_name"

            dc = New SqlCommand(sSPSQL, cn)
            dc.Parameters.AddWithValue("@country_name", countryname)

            da = dc.ExecuteReader

            While da.Read
                retvalue = da(2).ToString
            End While
            da.Close()
        Catch ex As Exception

        Finally
            cn.Close()
        End Try

        Return retvalue
    End Function

    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" (ByVal lpApplicationName As String, _
        ByVal lpKeyName As String, ByVal lpDefault As String, _
        ByVal lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) _
    As Int32

    ''' <summary>
    ''' Only entries from index 1 with a non-empty name are read; index 0 is skipped. Each current
    ''' KeyValue(i) is passed as the default for a missing key. A result of 0 characters stores "".
    ''' </summary>
    Public Sub ReadINIFile(ByVal INIPath As String, ByVal SectionName As String, _
                ByVal KeyName() As String, ByRef KeyValue() As String)
        Dim strTemp As String
        Dim intRes As Integer
        Dim i As Integer
        ' The 1024-character buffer is the most the API can write per key, so longer values are
        ' cut short.
        strTemp = Space(1024)
        For i = 1 To KeyName.Length() - 1
            If KeyName(i) <> "" Then
                intRes = GetPrivateProfileString(SectionName, KeyName(i), KeyValue(i), _
                            strTemp, strTemp.Length, LTrim(RTrim(INIPath)))
                If intRes > 0 Then
                    ' The return value is the count of characters written, so Substring drops the
                    ' unused space padding.
                    KeyValue(i) = strTemp.Substring(0, intRes)
                Else
                    KeyValue(i) = ""
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' True only when GetResponse succeeds; an invalid URL, an unreachable host or an HTTP error
    ''' status throws and yields False. The response body is never read, only closed.
    ''' </summary>
    Public Function CheckURL(ByVal URL As String) As Boolean
        Try
            Dim response As WebResponse = Nothing
            Dim request As HttpWebRequest = CType(WebRequest.Create(URL), HttpWebRequest)
            response = request.GetResponse()
            response.Close()
            Return True
        Catch
            Return False
        End Try
    End Function

End Class
