Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Web
Imports System.Web.Hosting
Imports Xunit

''' <summary>
''' Lives in the application domain of the Site folder and runs one request there.
''' </summary>
Public Class Runner
    Inherits MarshalByRefObject

    ''' <summary>
    ''' Runs inside the Site application domain. The response is written to a StringWriter, and
    ''' because ProcessRequest can finish after it returns, the method waits on Done until
    ''' EndOfRequest sets it.
    ''' </summary>
    Public Function Process(ByVal page As String, ByVal body As String) As String
        Dim output As New StringWriter()
        Dim request As New FormRequest(page, output, body)
        HttpRuntime.ProcessRequest(request)
        request.Done.WaitOne()
        Return output.ToString()
    End Function
End Class

''' <summary>
''' A GET, or a POST of a url-encoded form when a body is given.
''' </summary>
Public Class FormRequest
    Inherits SimpleWorkerRequest

    Public ReadOnly Done As New ManualResetEvent(False)
    ''' <summary>
    ''' Nothing means a GET. Otherwise it holds the UTF-8 form body.
    ''' </summary>
    Private ReadOnly _body As Byte()

    Public Sub New(ByVal page As String, ByVal output As TextWriter, ByVal body As String)
        ' The query string is empty, so every field reaches the page through the body.
        MyBase.New(page, String.Empty, output)
        If body IsNot Nothing Then
            _body = Encoding.UTF8.GetBytes(body)
        End If
    End Sub

    Public Overrides Function GetHttpVerbName() As String
        Return If(_body Is Nothing, "GET", "POST")
    End Function

    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Return _body
    End Function

    ''' <summary>
    ''' The whole body is handed over by GetPreloadedEntityBody, so the runtime has nothing more to
    ''' read.
    ''' </summary>
    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return True
    End Function

    Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
        ' Only a POST reports a content type and a length. The length is the byte count, so "Bob &
        ' Co" encoded as "Bob+%26+Co" gives 10.
        If _body IsNot Nothing AndAlso index = HeaderContentType Then
            Return "application/x-www-form-urlencoded"
        End If
        If _body IsNot Nothing AndAlso index = HeaderContentLength Then
            Return _body.Length.ToString()
        End If
        Return MyBase.GetKnownRequestHeader(index)
    End Function

    Public Overrides Sub EndOfRequest()
        Done.Set()
    End Sub
End Class

''' <summary>
''' Opens a page of the Site folder and posts its form back as a browser would: every hidden and
''' text input of the last response, with the given fields put over them.
''' </summary>
Public Class Browser
    ''' <summary>
    ''' One host serves every Browser instance. It is created lazily under HostLock so that tests
    ''' running in parallel don't start two.
    ''' </summary>
    Private Shared _host As Runner
    Private Shared ReadOnly HostLock As New Object()
    Private _page As String
    Public Html As String

    Private Shared Function Host() As Runner
        SyncLock HostLock
            If _host Is Nothing Then
                Dim site As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Site")
                Directory.CreateDirectory(Path.Combine(site, "bin"))
                ' Copies the SampleControlsVB assemblies into Site\bin, overwriting older copies,
                ' so the new application domain can load the controls and page classes.
                For Each dll As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "SampleControlsVB*.dll")
                    File.Copy(dll, Path.Combine(site, "bin", Path.GetFileName(dll)), True)
                Next
                ' CreateApplicationHost starts an application domain rooted at Site and returns a
                ' proxy to the Runner there, since Runner is a MarshalByRefObject.
                _host = DirectCast(ApplicationHost.CreateApplicationHost(GetType(Runner), "/", site), Runner)
            End If
            Return _host
        End SyncLock
    End Function

    Public Function Open(ByVal page As String) As String
        _page = page
        ' _page is remembered so that Post and Click send later requests back to the same page.
        Html = Host().Process(page, Nothing)
        Return Html
    End Function

    ''' <summary>Fields come as name, value, name, value...</summary>
    Public Function Post(ByVal ParamArray fields() As String) As String
        Dim form As New Specialized.NameValueCollection()
        ' Copies every hidden and text input of the last response into the form. Submit buttons
        ' are left out, so only a button passed through fields gets posted.
        For Each input As Match In Regex.Matches(Html, "<input\b[^>]*>")
            Dim type As String = Attribute(input.Value, "type")
            If type = "hidden" OrElse type = "text" Then
                form(Attribute(input.Value, "name")) = Attribute(input.Value, "value")
            End If
        Next
        ' Pairs are read two at a time and overwrite scraped values with the same name. For
        ' example, ("Name", "") empties the Name box.
        For i As Integer = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Dim body As New StringBuilder()
        For Each name As String In form.AllKeys
            ' Names and values are URL-encoded, and each pair ends with "&", including the last
            ' one.
            body.Append(HttpUtility.UrlEncode(name)).Append("="c).Append(HttpUtility.UrlEncode(form(name))).Append("&"c)
        Next
        Html = Host().Process(_page, body.ToString())
        Return Html
    End Function

    ''' <summary>Clicks the submit button of the given index among those whose name starts with the prefix.</summary>
    Public Function Click(ByVal prefix As String, Optional ByVal index As Integer = 0) As String
        ' index counts down over the matching submit buttons. With index 1 the first match only
        ' decrements it, and the second match is posted with its own name and value.
        For Each input As Match In Regex.Matches(Html, "<input\b[^>]*>")
            Dim name As String = Attribute(input.Value, "name")
            If Attribute(input.Value, "type") = "submit" AndAlso name.StartsWith(prefix) Then
                If index = 0 Then
                    Return Post(name, Attribute(input.Value, "value"))
                End If
                index -= 1
            End If
        Next
        ' Reached when fewer buttons match than the index asks for.
        Throw New InvalidOperationException("No button under " & prefix & " in " & Html)
    End Function

    ''' <summary>The markup inside the div of the given id.</summary>
    Public Function Part(ByVal id As String) As String
        ' The non-greedy match ends at the first </div> after the opening tag, so the part runs up
        ' to the first closing div it meets.
        Dim found As Match = Regex.Match(Html, "<div id=""" & id & """>(.*?)</div>", RegexOptions.Singleline)
        Assert.True(found.Success, id & " not found in " & Html)
        Return found.Groups(1).Value
    End Function

    Public Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        ' Accepts double or single quotes. Only one of groups 2 and 3 captures, so joining them
        ' yields the value, and a missing attribute yields "". HtmlDecode turns "Bob &amp; Co"
        ' back into "Bob & Co".
        Dim found As Match = Regex.Match(tag, "\s" & name & "=(""([^""]*)""|'([^']*)')", RegexOptions.IgnoreCase)
        Return HttpUtility.HtmlDecode(found.Groups(2).Value & found.Groups(3).Value)
    End Function
End Class
