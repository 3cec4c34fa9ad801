Option Strict On
Option Explicit On

Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Web

Public Class CInet
    Implements IDisposable

Public Delegate Sub StatusUpdateEventHandler(ByVal sMsg As String)
    Public Event StatusUpdate As StatusUpdateEventHandler
    ''' <summary>
    ''' One container is reused by every PostData request, so cookies a server sets stay in place
    ''' for later posts until ClearCookies replaces it.
    ''' </summary>
    Private moCookies As CookieContainer
    ''' <summary>
    ''' Holds the result for both ReadURL and PostData, which poll it. Nothing means still pending,
    ''' and any other value, including "", ends the wait. Callbacks on other threads write it, so
    ''' only one request per instance can be in flight.
    ''' </summary>
    Private msResponse As String
    ''' <summary>
    ''' Set by PostData just before SubmitRequestCallback reads it to build the body.
    ''' </summary>
    Private mcolParamValues As NameValueCollection
    ''' <summary>
    ''' Each PostData callback sets this event in its Finally, whatever the outcome.
    ''' </summary>
    Private moResetEvent As ManualResetEvent
    ''' <summary>
    ''' Set by any failed transfer and never cleared by the transfer methods. Only the
    ''' ConnectionError setter resets it, so it reports whether any call since then has failed.
    ''' </summary>
    Private mbErrorsOccurred As Boolean
    ''' <summary>
    ''' In seconds. PostData uses it directly. ReadURL uses it only as a lower bound together with
    ''' gnInternetTimeout.
    ''' </summary>
    Private mnTimeout As Int32
    ''' <summary>
    ''' Chooses between URL-encoded name=value pairs and raw concatenated values when
    ''' SubmitRequestCallback builds the body.
    ''' </summary>
    Private mbEncoding As Boolean
    ''' <summary>
    ''' Set by DownloadStringAsyncCallback on cancellation or error and copied to ReadURL's bError.
    ''' </summary>
    Private mbReadFailed As Boolean

    ''' <summary>
    ''' Read only by ReadURL. PostData, FileDownLoad and RemoteFileSize use default certificate
    ''' handling.
    ''' </summary>
    Private mbDisableDSLCertificate As Boolean

    Private sslFailureCallback As System.Net.Security.RemoteCertificateValidationCallback

    Public Sub New()
        moCookies = New CookieContainer()
        moResetEvent = New ManualResetEvent(False)
        ' With DisableDSLCertificate set, a server certificate that fails validation is accepted.
        sslFailureCallback = Function(sender, oCert, oChain, nErrors) True
    End Sub

    ''' <summary>
    ''' Calling PostData after this throws, because moResetEvent is Nothing by then.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dim sNativeInfo As String = String.Empty
        Try
            moCookies = Nothing
            If Not moResetEvent Is Nothing Then
                moResetEvent.Close()
            End If
            moResetEvent = Nothing
            mcolParamValues = Nothing
            GC.SuppressFinalize(Me)
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo) = True
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Starts an asynchronous download and spins on the calling thread until
    ''' DownloadStringAsyncCallback sets msResponse. When called on a UI thread, the WebClient
    ''' raises its completed event through the message loop, so the DoEvents call is what lets the
    ''' callback run. Returns "" on any failure, with bError set.
    ''' </summary>
    Public Function ReadURL(ByVal sURL As String, ByRef bError As Boolean) As String
        Dim sNativeInfo As String = String.Empty
        Try
            Dim wc As New CCertWebClient
            Dim dtStartdate As DateTime = Now()

            ' For example, with ConnectionTimeout 0 and gnInternetTimeout 30, the limit is 30
            ' seconds.
            Dim nTimeout As Integer = Math.Max(mnTimeout, gnInternetTimeout)

            ' Cleared first so the loop waits for this call's own result and not a value left by
            ' an earlier request.
            msResponse = Nothing
            mbReadFailed = False
            ' Attached per call and removed after disposal, so a reused instance never gets a
            ' second handler.
            AddHandler wc.DownloadStringCompleted, AddressOf DownloadStringAsyncCallback

            If mbDisableDSLCertificate = True Then
                wc.CertificateCallback = sslFailureCallback
            End If
            Try
                wc.DownloadStringAsync(New Uri(sURL))
                While msResponse Is Nothing
                    System.Windows.Forms.Application.DoEvents()
                    System.Threading.Thread.Sleep(10)
                    ' Once the limit has passed, CancelAsync is requested on every pass until the
                    ' callback arrives with Cancelled set. That sets msResponse to "" and ends the
                    ' loop.
                    If TimeSpan.FromSeconds(nTimeout) < Date.Now.Subtract(dtStartdate) Then
                        wc.CancelAsync()
                    End If
                End While
                bError = mbReadFailed
            Catch ex As Exception
                Call Log("ReadURL failed: " & ex.Message + vbCrLf + "Error URL=" + sURL)
                bError = True
            End Try

            wc.Dispose()
            RemoveHandler wc.DownloadStringCompleted, AddressOf DownloadStringAsyncCallback
            If msResponse Is Nothing Then
                msResponse = ""
            End If
            Return msResponse
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo) = True
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' The Cancelled and Error checks come first because reading e.Result in either state throws. A
    ''' null Result with no error yields "" without marking the read as failed.
    ''' </summary>
    Private Sub DownloadStringAsyncCallback(ByVal sender As Object, ByVal e As System.Net.DownloadStringCompletedEventArgs)
        Dim sNativeInfo As String = String.Empty
        Try
            If e.Cancelled Then
                mbReadFailed = True
                msResponse = ""
                Return
            End If
            If e.Error IsNot Nothing Then
                mbReadFailed = True
                msResponse = ""
                Return
            End If
            If e.Result Is Nothing Then
                msResponse = ""
                Return
            End If
            msResponse = e.Result
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo) = True
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the form body synchronously and then reads the response through chained thread-pool
    ''' callbacks that fill oState.RequestData and finally msResponse. Meanwhile this thread pumps
    ''' messages and polls msResponse. A WebException anywhere ends the call with ""; other
    ''' exceptions are rethrown to the outer filter.
    ''' </summary>
    Public Function PostData(ByVal sURL As String, ByVal colParamValues As NameValueCollection) As String
        Dim sNativeInfo As String = String.Empty
        Try
            Dim oURI As Uri
            Dim oReq As HttpWebRequest
            Dim oState As CRequestState
            Dim oIO As IAsyncResult
            Dim oException As Exception
            Try
                oURI = New Uri(sURL)
                oState = New CRequestState()
                msResponse = Nothing
                moResetEvent.Reset()
                RaiseEvent StatusUpdate("Setting up Request.")
                mcolParamValues = colParamValues
                oReq = CType(HttpWebRequest.Create(oURI), HttpWebRequest)
                oReq.CookieContainer = moCookies
                oReq.Method = "POST"
                oReq.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1)"
                oReq.ContentType = "application/x-www-form-urlencoded"
                RaiseEvent StatusUpdate("Sending Request.")
                oState.WebRequest = oReq
                ' The body is written and its stream closed before BeginGetResponse, so the
                ' request is complete when the response is requested.
                SubmitRequestCallback(oReq.GetRequestStream())
                RaiseEvent StatusUpdate("Updating Cookies.")
                UpdateCookies(oURI, oReq.CookieContainer.GetCookies(oURI))
                RaiseEvent StatusUpdate("Receiving Response.")
                oIO = oReq.BeginGetResponse(New AsyncCallback(AddressOf GetResponseCallback), oState)
                ' Converts mnTimeout from seconds to milliseconds, for example 10 becomes 10000.
                ' When it elapses before the response headers arrive, ResponseTimeoutCallback
                ' aborts the request. At 0 the wait times out at once unless the response has
                ' already completed.
                ThreadPool.RegisterWaitForSingleObject(oIO.AsyncWaitHandle, New WaitOrTimerCallback(AddressOf ResponseTimeoutCallback), oReq, (mnTimeout * 1000), True)
                moResetEvent.WaitOne()
                Dim dtStartdate As DateTime = Now()
                Dim nLastLength As Int32 = 0
                ' Idle timeout: the timer restarts whenever RequestData grows. With mnTimeout 10,
                ' a body that streams steadily for a minute is kept, but 10 seconds with no new
                ' chunk sets msResponse to "" and aborts.
                While msResponse Is Nothing
                    System.Windows.Forms.Application.DoEvents()
                    System.Threading.Thread.Sleep(1)
                    If oState.RequestData.Length <> nLastLength Then
                        nLastLength = oState.RequestData.Length
                        dtStartdate = Now()
                    ElseIf TimeSpan.FromSeconds(mnTimeout) < Date.Now.Subtract(dtStartdate) Then
                        msResponse = ""
                        oReq.Abort()
                    End If
                End While
                If Not oState.WebResponse Is Nothing Then
                    oState.WebResponse.Close()
                End If
                RaiseEvent StatusUpdate("Response Received.")
                Return msResponse
            Catch ex As Exception
                oException = ex
                msResponse = ""
                mbErrorsOccurred = True
                PostData = ""
                If TypeOf oException Is WebException Then
                Else
                    Throw oException
                End If
            End Try
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo) = True
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Builds the form body and writes it to the request stream. In encoded mode, the values a="1
    ''' 2" and b="x" become "a=1+2&amp;b=x". In raw mode, keys are ignored and values are appended
    ''' verbatim, so a single value "a=1&amp;b=2" must already be in final form.
    ''' </summary>
    Private Sub SubmitRequestCallback(ByVal oPostStream As Stream)
        Dim nIdx As Int32
        Dim sPostData As String
        Dim abPostData As Byte()
        Dim oException As Exception

        Try
            sPostData = ""
            If Not mcolParamValues Is Nothing Then
                If mbEncoding Then
                    For nIdx = 0 To mcolParamValues.Count - 1
                        ' Only the last pair omits the trailing ampersand, so the body never ends
                        ' with a separator.
                        If nIdx < mcolParamValues.Count - 1 Then
                            sPostData = sPostData & BuildParam(mcolParamValues.GetKey(nIdx), mcolParamValues.Item(nIdx), False)
                        Else
                            sPostData = sPostData & BuildParam(mcolParamValues.GetKey(nIdx), mcolParamValues.Item(nIdx), True)
                        End If
                    Next
                Else
                    For nIdx = 0 To mcolParamValues.Count - 1
                        sPostData = sPostData & mcolParamValues.Item(nIdx)
                    Next
                End If
            End If
            ' Encoded as ASCII, which maps any non-ASCII character to '?'. Because of this, the
            ' string length equals the byte count used in the Write below.
            abPostData = Encoding.ASCII.GetBytes(sPostData)
            oPostStream.Write(abPostData, 0, sPostData.Length)
            ' Closing the stream finishes the request body. GetResponse-side calls expect this to
            ' have happened.
            oPostStream.Close()
        Catch ex As Exception
            oException = ex
            msResponse = ""
            mbErrorsOccurred = True
            If TypeOf oException Is WebException Then
            Else
                Throw oException
            End If
        Finally
            If Not moResetEvent Is Nothing Then
                moResetEvent.Set()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a thread pool thread when the response headers arrive. EndGetResponse throws a
    ''' WebException for HTTP error statuses and after an abort. That path sets msResponse to "" and
    ''' ends PostData's poll loop. On success it starts the first 1024-byte read.
    ''' </summary>
    Private Sub GetResponseCallback(ByVal oResult As IAsyncResult)
        Dim oReq As HttpWebRequest
        Dim oState As CRequestState
        Dim oResponseStream As Stream
        Dim oIO As IAsyncResult
        Dim oException As Exception

        Try
            oState = CType(oResult.AsyncState, CRequestState)
            oReq = CType(oState.WebRequest, HttpWebRequest)
            oState.WebResponse = CType(oReq.EndGetResponse(oResult), HttpWebResponse)
            oResponseStream = oState.WebResponse.GetResponseStream()
            oState.ResponseStream = oResponseStream
            oIO = oResponseStream.BeginRead(oState.ReadBuffer, 0, 1024, New AsyncCallback(AddressOf ReadResponseCallback), oState)
        Catch ex As Exception
            oException = ex
            msResponse = ""
            mbErrorsOccurred = True
            If TypeOf oException Is WebException Then
            Else
                Throw oException
            End If
        Finally
            If Not moResetEvent Is Nothing Then
                moResetEvent.Set()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Each completion decodes one chunk and immediately starts the next read, forming a chain
    ''' until a read returns 0 bytes at end of stream. Then the accumulated text is published to
    ''' msResponse. Every appended chunk lengthens RequestData, which restarts PostData's idle
    ''' timer.
    ''' </summary>
    Private Sub ReadResponseCallback(ByVal oResult As IAsyncResult)
        Dim nCount As Int32
        Dim oIO As IAsyncResult
        Dim oState As CRequestState
        Dim oReadStream As Stream
        Dim oException As Exception

        Try
            oState = CType(oResult.AsyncState, CRequestState)
            oReadStream = oState.ResponseStream
            nCount = oReadStream.EndRead(oResult)
            If nCount > 0 Then
                ' GetMaxCharCount sizes the array for the worst case of the chunk, so GetChars
                ' cannot overflow it. Only the count GetChars returns is appended.
                Dim achChars As Char() = New Char(Encoding.UTF8.GetMaxCharCount(nCount) - 1) {}
                ' The per-request Decoder keeps an incomplete multi-byte UTF-8 sequence from the
                ' end of one chunk and finishes it with the next chunk, so characters split across
                ' reads decode correctly.
                oState.RequestData.Append(achChars, 0, oState.TextDecoder.GetChars(oState.ReadBuffer, 0, nCount, achChars, 0))
                oIO = oReadStream.BeginRead(oState.ReadBuffer, oState.Offset, oState.BufferSize, New AsyncCallback(AddressOf ReadResponseCallback), oState)
            Else
                If oState.RequestData.Length > 0 Then
                    msResponse = oState.RequestData.ToString()
                Else
                    msResponse = ""
                End If
                oReadStream.Close()
            End If
        Catch ex As Exception
            oException = ex
            msResponse = ""
            mbErrorsOccurred = True
            If TypeOf oException Is WebException Then
            Else
                Throw oException
            End If
        Finally
            If Not moResetEvent Is Nothing Then
                moResetEvent.Set()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs once from the registration in PostData. bTimedOut is False when the handle was
    ''' signalled because the response arrived, and nothing happens then. On a timeout, it empties
    ''' msResponse and aborts the request, which makes pending End calls throw a WebException.
    ''' </summary>
    Private Sub ResponseTimeoutCallback(ByVal oState As Object, ByVal bTimedOut As Boolean)
        Dim oReq As HttpWebRequest
        If bTimedOut = True Then
            oReq = CType(oState, HttpWebRequest)
            If Not oReq Is Nothing Then
                msResponse = ""
                oReq.Abort()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both parts are URL-encoded, so a space becomes "+". For example, ("q", "a b", False) gives
    ''' "q=a+b&amp;".
    ''' </summary>
    Private Function BuildParam(ByVal sParamName As String, ByVal sParamValue As String, ByVal bLast As Boolean) As String
        Return HttpUtility.UrlEncode(sParamName) & "=" & HttpUtility.UrlEncode(sParamValue) & CStr(IIf(bLast = False, "&", ""))
    End Function

    Public Shared Function UrlEncode(ByVal sUrl As String) As String
        Dim sNativeInfo As String = String.Empty
        Try
            Return HttpUtility.UrlEncode(sUrl)
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo) = True
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Later PostData requests start with no cookies. A request already in progress keeps the
    ''' container it was given.
    ''' </summary>
    Public Sub ClearCookies()
        Dim sNativeInfo As String = String.Empty
        Try
            moCookies = New CookieContainer()
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo) = True
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds each cookie in colCookies to the collection returned by moCookies.GetCookies for oURI.
    ''' </summary>
    Private Sub UpdateCookies(ByVal oURI As Uri, ByVal colCookies As CookieCollection)
        Dim colMyCookies As CookieCollection
        Dim oCookie As Cookie

        colMyCookies = moCookies.GetCookies(oURI)
        For Each oCookie In colCookies
            colMyCookies.Add(oCookie)
        Next
    End Sub

    Public Property DisableDSLCertificate() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return mbDisableDSLCertificate
            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo) = True
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbDisableDSLCertificate = Value
        End Set
    End Property

    ''' <summary>
    ''' Reports the sticky error flag. Set it to False before a call to learn whether that call
    ''' alone failed.
    ''' </summary>
    Public Property ConnectionError() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return mbErrorsOccurred
            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo) = True
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbErrorsOccurred = Value
        End Set
    End Property

    ''' <summary>
    ''' In seconds. It is multiplied by 1000 for the thread-pool wait and compared as a TimeSpan in
    ''' the poll loops.
    ''' </summary>
    Public Property ConnectionTimeout() As Int32
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return mnTimeout
            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo) = True
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As Int32)
            mnTimeout = Value
        End Set
    End Property


    ''' <summary>
    ''' Blocking download to sLocalFile. Any WebException, not only a missing file, returns False
    ''' with bNotFound set True. Other exceptions go to the filtered handler. bNotFound is only ever
    ''' assigned True, so on success it keeps the caller's value.
    ''' </summary>
    Public Function FileDownLoad(ByVal sFileURL As String, ByVal sLocalFile As String, ByRef bNotFound As Boolean) As Boolean
        Dim sNativeInfo As String = String.Empty
        Try
            Dim bDownloaded As Boolean
            Dim wc As New WebClient
            Try
                wc.DownloadFile(sFileURL, sLocalFile)
                bDownloaded = True
            Catch ex As Exception
                Dim ex1 As Exception = ex
                mbErrorsOccurred = True
                bDownloaded = False
                If Not TypeOf ex1 Is WebException Then
                    Throw ex1
                Else
                    bNotFound = True
                End If
            Finally
                wc.Dispose()
            End Try

            Return bDownloaded
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo) = True
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns the WebClient that owns the transfer, so the caller can cancel it and must dispose
    ''' it once the completed handler runs. Setup failures, such as a bad URL, set the error flag
    ''' and are rethrown.
    ''' </summary>
    Public Function FileDownloadAsync(ByVal sFileURL As String, ByVal sLocalFile As String, ByVal oUserData As Object, ByVal oProgressDelegate As DownloadProgressChangedEventHandler, ByVal oCompletedDelegate As AsyncCompletedEventHandler) As WebClient
        Dim wc As New WebClient
        Try
            AddHandler wc.DownloadFileCompleted, oCompletedDelegate
            AddHandler wc.DownloadProgressChanged, oProgressDelegate
            wc.DownloadFileAsync(New Uri(sFileURL), sLocalFile, oUserData)
            Return wc
        Catch ex As Exception
            mbErrorsOccurred = True
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sends a HEAD request and parses Content-Length. For example, "2048" returns 2048, while a
    ''' missing or unparsable header makes TryParse fail and returns -1. GetResponse throws on HTTP
    ''' errors or a timeout. If the filter then handles the exception, the function returns 0.
    ''' </summary>
    Public Shared Function RemoteFileSize(ByVal sURL As String, ByVal nTimeout As Int32) As Int64
        Dim sNativeInfo As String = String.Empty
        Try
            Dim nFileSize As Int64 = 0
            Dim wr As WebRequest = WebRequest.Create(sURL)

            wr.Method = "HEAD"
            wr.Timeout = nTimeout * 1000
            Dim wd As WebResponse = wr.GetResponse()
            Try
                If Int64.TryParse(wd.Headers.Get("Content-Length"), nFileSize) Then
                    Return nFileSize
                End If
                Return -1
            Finally
                wd.Close()
            End Try
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo) = True
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
    End Function

    ' A WebClient whose requests take CertificateCallback as their own certificate check; other connections keep theirs.
    Private Class CCertWebClient
        Inherits System.Net.WebClient
        Public CertificateCallback As System.Net.Security.RemoteCertificateValidationCallback

        Protected Overrides Function GetWebRequest(ByVal oAddress As Uri) As WebRequest
            Dim oReq As WebRequest = MyBase.GetWebRequest(oAddress)
            ' Set on every request the client creates. If CertificateCallback was left Nothing,
            ' the request keeps default validation.
            If TypeOf oReq Is HttpWebRequest Then CType(oReq, HttpWebRequest).ServerCertificateValidationCallback = CertificateCallback
            Return oReq
        End Function
    End Class

    ''' <summary>
    ''' Per-request state passed as AsyncState from BeginGetResponse through every chained read, so
    ''' the callbacks share the request, response, stream, buffer and accumulated text without using
    ''' instance fields.
    ''' </summary>
    Private Class CRequestState

        Private Const BUFFER_SIZE As Int32 = 1024
        Private moRequestData As StringBuilder
        Private mabReadBuffer As Byte()
        Private moWebRequest As WebRequest
        Private moWebResponse As WebResponse
        Private moResponseStream As Stream
        ''' <summary>
        ''' One decoder per request, so a partial UTF-8 sequence never carries over between
        ''' requests.
        ''' </summary>
        Private moTextDecoder As Decoder = Encoding.UTF8.GetDecoder()

        Public Sub New()
            ' A VB ReDim bound is the last index, so the array holds 1025 bytes. Reads only ever
            ' use the first 1024.
            ReDim mabReadBuffer(BUFFER_SIZE)
            moRequestData = New StringBuilder("")
            moWebRequest = Nothing
            moResponseStream = Nothing
        End Sub

        Public Property WebRequest() As WebRequest
            Get
                Return moWebRequest
            End Get
            Set(ByVal oValue As WebRequest)
                moWebRequest = oValue
            End Set
        End Property

        Public Property WebResponse() As WebResponse
            Get
                Return moWebResponse
            End Get
            Set(ByVal oValue As WebResponse)
                moWebResponse = oValue
            End Set
        End Property

        Public Property ResponseStream() As Stream
            Get
                Return moResponseStream
            End Get
            Set(ByVal oValue As Stream)
                moResponseStream = oValue
            End Set
        End Property

        Public Property ReadBuffer() As Byte()
            Get
                Return mabReadBuffer
            End Get
            Set(ByVal abValue As Byte())
                mabReadBuffer = abValue
            End Set
        End Property

        Public Property RequestData() As StringBuilder
            Get
                Return moRequestData
            End Get
            Set(ByVal oValue As StringBuilder)
                moRequestData = oValue
            End Set
        End Property

        Public ReadOnly Property BufferSize() As Int32
            Get
                Return BUFFER_SIZE
            End Get
        End Property

        Public ReadOnly Property TextDecoder() As Decoder
            Get
                Return moTextDecoder
            End Get
        End Property

        ''' <summary>
        ''' Each read fills the buffer from the start, which works because the previous chunk is
        ''' decoded and appended before the next read begins.
        ''' </summary>
        Public ReadOnly Property Offset() As Int32
            Get
                Return 0
            End Get
        End Property

    End Class

End Class
