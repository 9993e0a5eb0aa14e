' Checks a web page for a newer release of the calling application and downloads that release's
' Setup ZIP. The constructor records the page address, a one-time network-availability snapshot
' and the calling assembly's file version. CheckForUpdate or CheckForUpdateAsync then scrapes the
' page and reads a four-part version from a ZIP file name. Failing that, it reads the file version
' of the first .exe inside the downloaded ZIP, and it compares the result with the caller's
' version. The download methods reuse any DownloadUrl already stored, or else resolve it once
' under a shared semaphore, then stream the ZIP to disk with optional percentage progress. The
' synchronous and async methods repeat the same steps in pairs, sharing DownloadUrl and
' _downloadVersion.
Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Http
Imports System.Net.NetworkInformation
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.IO.Compression
Imports System.Windows.Forms

Public Class Updater
    ' Uses HttpClient as the actual download path on the Task pipeline so
    ' cancellation is observed throughout the task rather than only before
    ' the download begins. WebClient is kept for pageContent and zip metadata.

    ' Cache the resolved download URL across calls; the page scrape is by far
    ' the most expensive step, and it only needs to happen once per instance.
    ' Gate ensures concurrent callers serialize through the page-resolution step
    ' so only one task ever scrapes the page at a time.

    Private Shared ReadOnly _httpClient As HttpClient = CreateHttpClient()
    Private Shared ReadOnly _urlResolutionGate As New SemaphoreSlim(1, 1)

    ''' <summary>
    ''' Captures the whole href value, query string included, for any link ending in a
    ''' version-numbered .zip with optional Setup_ and Version_ prefixes; three- and four-part
    ''' versions both match. It is kept as a string and passed to Regex.Match on each use, unlike
    ''' VersionRegex.
    ''' </summary>
    Protected Shared ReadOnly LinkPattern As String =
        "href=""([^""]*(?:Setup_)?(?:Version_)?\d+\.\d+\.\d+(?:\.\d+)?\.zip[^""]*)"""
    ''' <summary>
    ''' Captures only the version digits of the first versioned .zip name anywhere in the page text,
    ''' whether inside a link or not; for a page naming Setup_Version_2.1.0.5.zip, group 1 is
    ''' 2.1.0.5.
    ''' </summary>
    Protected Shared ReadOnly VersionRegex As New Regex(
        "(?:Setup_)?(?:Version_)?(\d+\.\d+\.\d+(?:\.\d+)?)\.zip",
        RegexOptions.IgnoreCase Or RegexOptions.Compiled)

    ''' <summary>
    ''' The shared client has no timeout, so a long download is never cut off by elapsed time; the
    ''' async methods stop only through their cancellation token. Being Shared, one client and its
    ''' connections serve every instance.
    ''' </summary>
    Private Shared Function CreateHttpClient() As HttpClient
        Return New HttpClient With {
            .Timeout = Timeout.InfiniteTimeSpan
        }
    End Function
    ''' <summary>
    ''' Download the Setup ZIP to the user's Downloads folder with a file dialog (synchronous blocking).
    ''' </summary>
    ''' <returns>True if download succeeded</returns>
    Public Function DownloadUpdate(Optional owner As IWin32Window = Nothing,
                                   Optional progress As IProgress(Of Double) = Nothing) As Boolean
        ' The catch rethrows with a bare Throw, so any failure from page resolution, the dialog or
        ' the download reaches the caller with its original stack trace.
        Try
            ' The URL is resolved before the dialog opens so its file name can be suggested; the
            ' page is therefore fetched even when the user then cancels.
            EnsureDownloadUrl()
            Dim fileName = ExtractFileName(DownloadUrl)

            Using dlg As New SaveFileDialog()
                dlg.InitialDirectory = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Downloads")
                dlg.FileName = fileName
                dlg.Filter = filter

                ' With an owner the dialog is modal to that window; cancelling returns False
                ' without downloading anything.
                Dim result = If(owner IsNot Nothing, dlg.ShowDialog(owner), dlg.ShowDialog())
                If result <> DialogResult.OK Then Return False

                ' overwrite keeps its default of True here, since SaveFileDialog's own overwrite
                ' prompt is where replacing an existing file is confirmed.
                Return DownloadUpdateTo(dlg.FileName, progress)
            End Using
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Downloads the Setup ZIP into an exact local path without showing a UI picker.
    ''' </summary>
    Public Function DownloadUpdateTo(targetFilePath As String,
                                     Optional progress As IProgress(Of Double) = Nothing,
                                     Optional overwrite As Boolean = True) As Boolean
        ' Argument checks run before any network work, so with overwrite False an existing file
        ' raises IOException before the page is touched.
        If String.IsNullOrWhiteSpace(targetFilePath) Then
            Throw New ArgumentException("Target file path must not be null or empty.", NameOf(targetFilePath))
        End If

        If Not overwrite AndAlso File.Exists(targetFilePath) Then
            Throw New IOException($"Target file already exists: {targetFilePath}")
        End If

        ' Set only once the target FileStream is open, so a failure during URL resolution, the
        ' request or directory creation never deletes a file this call did not write.
        Dim partialCreated As Boolean = False
        Try
            EnsureDownloadUrl()

            Dim targetDir = Path.GetDirectoryName(targetFilePath)
            ' GetDirectoryName gives an empty string for a bare file name, which is then written
            ' relative to the current directory without creating anything.
            If Not String.IsNullOrEmpty(targetDir) AndAlso Not Directory.Exists(targetDir) Then
                Directory.CreateDirectory(targetDir)
            End If

            ' Download using HttpClient (sync wrapper so we don't need an async pipeline).
            Using request As New HttpRequestMessage(HttpMethod.Get, DownloadUrl)
                ' ResponseHeadersRead returns once headers arrive, so the body streams through the
                ' 80 KB buffer instead of being held in memory; each GetResult blocks the calling
                ' thread until its task completes.
                Using response = _httpClient.SendAsync(request, HttpCompletionOption.ResponseHeadersRead).GetAwaiter().GetResult()
                    response.EnsureSuccessStatusCode()
                    Dim contentLength = response.Content.Headers.ContentLength
                    ' Percentages are reported only when the server sends a positive
                    ' Content-Length; otherwise progress receives just the final 100.
                    Dim reportProgress As Boolean = (progress IsNot Nothing AndAlso contentLength.HasValue AndAlso contentLength.Value > 0)

                    Using contentStream = response.Content.ReadAsStreamAsync().GetAwaiter().GetResult()
                        ' FileMode.Create truncates any existing file as soon as the stream opens,
                        ' and FileShare.None keeps other openers out while it is written.
                        Using fileStream As New FileStream(targetFilePath, FileMode.Create, FileAccess.Write, FileShare.None, 81920)
                            partialCreated = True

                            Dim buffer As Byte() = New Byte(81919) {}
                            Dim bytesRead As Long = 0
                            Dim lastReported As Double = -1

                            Do
                                Dim chunk = contentStream.Read(buffer, 0, buffer.Length)
                                If chunk <= 0 Then Exit Do
                                fileStream.Write(buffer, 0, chunk)
                                bytesRead += chunk

                                If reportProgress Then
                                    ' Rounded to one decimal so a report fires at most about once
                                    ' per 0.1 percent: with a 1,000,000-byte body, a first chunk
                                    ' of 81,920 bytes gives 8.192, reported as 8.2, and a later
                                    ' total still rounding to 8.2 is skipped.
                                    Dim current = Math.Round(bytesRead * 100.0 / contentLength.Value, 1)
                                    If current <> lastReported Then
                                        lastReported = current
                                        progress.Report(current)
                                    End If
                                End If
                            Loop
                        End Using
                    End Using
                End Using
            End Using

            ' Sent even when the loop already reported 100, so a listener may see 100 twice.
            If progress IsNot Nothing Then progress.Report(100)
            _downloadComplete = True
            Return True
        Catch ex As Exception
            ' Removes the file only if this call opened it, then rethrows the original exception.
            TryDeletePartialFile(targetFilePath, partialCreated)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Wait sits before Try so Release in Finally runs only after the gate was actually taken; the
    ''' unlocked test above lets callers skip the gate entirely once DownloadUrl is set.
    ''' </summary>
    Private Sub EnsureDownloadUrl()
        If Not String.IsNullOrEmpty(DownloadUrl) Then Return

        _urlResolutionGate.Wait()
        Try
            ' Another thread may have resolved it while we waited.
            If Not String.IsNullOrEmpty(DownloadUrl) Then Return

            Dim pageContent As String
            Dim resolvedUrl As String

            Using request As New HttpRequestMessage(HttpMethod.Get, _updateLink)
                ' A non-success status makes EnsureSuccessStatusCode throw HttpRequestException,
                ' which propagates to the download method.
                Using response = _httpClient.SendAsync(request).GetAwaiter().GetResult()
                    response.EnsureSuccessStatusCode()
                    pageContent = response.Content.ReadAsStringAsync().GetAwaiter().GetResult()
                End Using
            End Using

            Dim match = Regex.Match(pageContent, LinkPattern, RegexOptions.IgnoreCase)
            If Not match.Success Then
                ' Throws rather than returning False, so the download methods fail visibly when
                ' the page has no matching link.
                Throw New InvalidOperationException("No download link found for Setup zip file on the page.")
            End If

            resolvedUrl = match.Groups(1).Value
            ' A relative href is resolved against the update page address by standard URI rules,
            ' so a link relative to the page's folder becomes absolute; links already starting
            ' with http pass through.
            If Not resolvedUrl.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then
                resolvedUrl = New Uri(New Uri(_updateLink), resolvedUrl).ToString()
            End If

            ' Set only after successful resolution; on any exception DownloadUrl stays empty and
            ' the next call tries again.
            DownloadUrl = resolvedUrl
        Finally
            _urlResolutionGate.Release()
        End Try
    End Sub

    ''' <summary>
    ''' For an absolute URL, LocalPath drops the query and unescapes the path, so a link ending in
    ''' /files/Setup_1.2.3.4.zip?dl=1 yields Setup_1.2.3.4.zip. Other strings fall back to the last
    ''' path segment with anything after ? removed.
    ''' </summary>
    Private Shared Function ExtractFileName(url As String) As String
        Dim uri As Uri = Nothing
        If Uri.TryCreate(url, UriKind.Absolute, uri) Then
            Return Path.GetFileName(uri.LocalPath)
        End If

        Dim fileName = Path.GetFileName(url)
        Dim idx = fileName.IndexOf("?"c)
        If idx >= 0 Then fileName = fileName.Substring(0, idx)
        Return fileName
    End Function

    Private Shared Sub TryDeletePartialFile(targetFilePath As String, fileCreated As Boolean)
        ' Exceptions while deleting are swallowed so the caller still sees the original download
        ' exception.
        If Not fileCreated Then Exit Sub
        Try
            If File.Exists(targetFilePath) Then
                File.Delete(targetFilePath)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Pipe-separated description and pattern pairs for the save dialog, with ZIP first so it is
    ''' the filter selected by default.
    ''' </summary>
    Private filter As String = "ZIP files (*.zip)|*.zip|All files (*.*)|*.*"

    ''' <summary>
    ''' Web URL for the update page source to scrape
    ''' </summary>
    ''' <returns>URL</returns>
    Public ReadOnly Property UpdateLink() As String
        Get
            Return _updateLink
        End Get
    End Property

    ''' <summary>
    ''' Set only by the string constructor; the parameterless constructor leaves it Nothing.
    ''' </summary>
    Private ReadOnly _updateLink As String

    ''' <summary>
    ''' Shared by the check and download paths: CheckForUpdate overwrites it whenever the page has a
    ''' link, while EnsureDownloadUrl fills it only when empty.
    ''' </summary>
    Private _downloadUrl As String
    ''' <summary>
    ''' Direct URL to the ZIP file containing the Setup.
    ''' </summary>
    Public Property DownloadUrl() As String
        Get
            Return _downloadUrl
        End Get
        Private Set
            _downloadUrl = Value
        End Set
    End Property

    ''' <summary>
    ''' Calling assembly
    ''' </summary>
    Private ReadOnly _callerAssembly As Assembly
    ''' <summary>
    ''' AssemblyFileVersion of the (calling) assembly 
    ''' </summary>
    ''' <returns>Version</returns>
    Public ReadOnly Property CallerFileVersion() As Version
        Get
            Return _callerFileVersion
        End Get
    End Property

    Private ReadOnly _callerFileVersion As Version
    ''' <summary>
    ''' Set by a check from the page or from the ZIP's executable; it stays Nothing until a check
    ''' finds a version.
    ''' </summary>
    Private _downloadVersion As Version
    ''' <summary>
    ''' The version of the download or current
    ''' </summary>
    ''' <returns>Version</returns>
    Public Property DownloadVersion() As Version
        Get
            Return _downloadVersion
        End Get
        Private Set
            _downloadVersion = Value
        End Set
    End Property

    ''' <summary>
    ''' Snapshot taken at construction; the check methods read it and never refresh it.
    ''' </summary>
    Private _networkConnected As Boolean
    ''' <summary>
    ''' Is the computer connected to a network
    ''' </summary>
    ''' <returns>boolean</returns>
    Public Property NetworkConnected() As Boolean
        Get
            Return _networkConnected
        End Get
        Private Set
            _networkConnected = Value
        End Set
    End Property

    ''' <summary>
    ''' Set True by the download methods only after the whole body is written; failures leave it
    ''' unchanged.
    ''' </summary>
    Private _downloadComplete As Boolean
    ''' <summary>
    ''' Download is complete
    ''' </summary>
    ''' <returns>boolean</returns>
    Public Property DownloadComplete() As Boolean
        Get
            Return _downloadComplete
        End Get
        Set(value As Boolean)
            _downloadComplete = value
        End Set
    End Property

    Private _UpdateAvailable As Boolean
    Public Property UpdateAvailable As Boolean
        Get
            Return _UpdateAvailable
        End Get
        Set(value As Boolean)
            _UpdateAvailable = value
        End Set
    End Property

    ''' <summary>
    ''' Constructor with no args
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Constructor with the Link to check for the update
    ''' </summary>
    ''' <param name="updateLink">the link</param>
    Public Sub New(updateLink As String)
        _updateLink = updateLink
        ' GetIsNetworkAvailable reports whether any network interface is up, not whether the
        ' update page is reachable.
        _networkConnected = System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable()
        ' GetCallingAssembly gives the assembly whose code called this constructor, and that
        ' assembly's file version is the one compared.
        _callerAssembly = System.Reflection.Assembly.GetCallingAssembly()
        Dim vinfo = FileVersionInfo.GetVersionInfo(_callerAssembly.Location)
        ' The Version constructor throws if the file version text is missing or not in
        ' major.minor[.build[.revision]] form, so construction fails in that case.
        _callerFileVersion = New Version(vinfo.FileVersion)

    End Sub

    ''' <summary>
    ''' Declared Overloads rather than Overrides, so a call through an Object reference still uses
    ''' Object.ToString.
    ''' </summary>
    Public Overloads Function ToString() As String
        Return $"Network connected={_networkConnected}, New Version={_downloadVersion}"
    End Function

    ''' <summary>
    ''' Checks the updateLink Url provided for a file with Version_n.n.n.n.zip
    ''' </summary>
    ''' <returns>true if new version available else false</returns>
    Public Function CheckForUpdate() As Boolean
        'Two Checks: Does the page content have a zip type file referece to version_n.n.n.n.zip
        'If not, check if zip file itself has a Setup file which contains a newer version number for the download require.  True or False returned
        Try
            ' Relies on the constructor's snapshot; with no network it returns False without any
            ' request.
            If Not _networkConnected Then
                Return False
            End If
            Using client = New WebClient()
                Dim pageContent = client.DownloadString(_updateLink)
                ' Stores the link, if found, in DownloadUrl so a later download skips the page
                ' scrape; its Boolean result is not needed here.
                TryResolveDownloadUrl(pageContent)

                Dim match = VersionRegex.Match(pageContent)
                If match.Success Then
                    Dim versionString = match.Groups(1).Value
                    If versionString.Count(Function(c As Char) c = "."c) = 3 Then
                        _downloadVersion = New Version(versionString)
                        Return _downloadVersion > _callerFileVersion
                    End If
                End If

                Return GetVersionFromZip(client, pageContent)
            End Using
        Catch
        End Try
        ' Every exception above, from network, parsing or the ZIP, ends here, so False means
        ' either no newer version or a failed check.
        Return False
    End Function


    Private Function GetVersionFromZip(client As WebClient, pageContent As String) As Boolean
        ' If the page had no link, DownloadUrl may still hold one from an earlier call, and that
        ' earlier ZIP is the one inspected.
        If String.IsNullOrEmpty(DownloadUrl) AndAlso Not TryResolveDownloadUrl(pageContent) Then
            Return False
        End If

        ' The entire ZIP is held in memory as a byte array, which ProcessZipData opens through a
        ' MemoryStream.
        Dim fileData = client.DownloadData(DownloadUrl)
        Return ProcessZipData(fileData)
    End Function

    Private Function TryResolveDownloadUrl(pageContent As String) As Boolean
        ' Same matching and relative-URL resolution as EnsureDownloadUrl, but a miss returns False
        ' instead of throwing, and a match replaces DownloadUrl even if it is already set.
        Dim match = Regex.Match(pageContent, LinkPattern, RegexOptions.IgnoreCase)
        If Not match.Success Then
            Return False
        End If

        Dim foundUrl = match.Groups(1).Value
        If Not foundUrl.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then
            foundUrl = New Uri(New Uri(_updateLink), foundUrl).ToString()
        End If

        DownloadUrl = foundUrl
        Return True
    End Function

    Private Function ProcessZipData(zipData As Byte()) As Boolean
        Using memStream = New MemoryStream(zipData)
            Using archive = New ZipArchive(memStream, ZipArchiveMode.Read)
                ' Takes the first .exe entry in archive order at any folder depth, since Name
                ' excludes the path; a ZIP without one counts as no update.
                Dim exeEntry = archive.Entries.FirstOrDefault(
                    Function(e) e.Name.EndsWith(".exe", StringComparison.OrdinalIgnoreCase))
                If exeEntry Is Nothing Then Return False

                ' FileVersionInfo reads from a file path, so the entry is copied to a uniquely
                ' named temp file that the Finally block deletes.
                Dim tempExePath = Path.Combine(Path.GetTempPath(), $"{Guid.NewGuid()}.exe")
                Try
                    Using exeStream = exeEntry.Open()
                        Using fileStream = New FileStream(tempExePath, FileMode.Create, FileAccess.Write)
                            exeStream.CopyTo(fileStream)
                        End Using
                    End Using
                    Dim versionInfo = FileVersionInfo.GetVersionInfo(tempExePath)
                    ' A missing or blank file version throws here and the Catch turns it into
                    ' False. A three-part version such as 1.2.3 has an undefined revision that
                    ' compares below 0, so it is lower than a caller's 1.2.3.0.
                    _downloadVersion = New Version(versionInfo.FileVersion.Trim())
                    Return _downloadVersion > _callerFileVersion
                Catch
                Finally
                    Try
                        If File.Exists(tempExePath) Then File.Delete(tempExePath)
                    Catch
                    End Try
                End Try
            End Using
        End Using
        ' Reached when the archive has no .exe or when extraction or version parsing failed.
        Return False
    End Function

    ''' <summary>
    ''' Async variant of <see cref="CheckForUpdate"/>. Uses async HTTP calls.
    ''' </summary>
    Public Async Function CheckForUpdateAsync() As Task(Of Boolean)
        ' Follows the same steps as CheckForUpdate with awaited WebClient calls; it takes no
        ' cancellation token, and every exception again yields False.
        Try
            If Not _networkConnected Then
                Return False
            End If
            Using client = New WebClient()
                Dim pageContent = Await client.DownloadStringTaskAsync(_updateLink)
                TryResolveDownloadUrl(pageContent)

                Dim match = VersionRegex.Match(pageContent)
                If match.Success Then
                    Dim versionString = match.Groups(1).Value
                    If versionString.Count(Function(c As Char) c = "."c) = 3 Then
                        _downloadVersion = New Version(versionString)
                        Return _downloadVersion > _callerFileVersion
                    End If
                End If

                Return Await GetVersionFromZipAsync(client, pageContent)
            End Using
        Catch
        End Try
        Return False
    End Function

    Private Async Function GetVersionFromZipAsync(client As WebClient, pageContent As String) As Task(Of Boolean)
        If String.IsNullOrEmpty(DownloadUrl) AndAlso Not TryResolveDownloadUrl(pageContent) Then
            Return False
        End If

        Dim fileData = Await client.DownloadDataTaskAsync(DownloadUrl)
        Return ProcessZipData(fileData)
    End Function

    ''' <summary>
    ''' Async variant of <see cref="DownloadUpdate"/>. Delegates to <see cref="DownloadUpdateToAsync"/>.
    ''' </summary>
    Public Async Function DownloadUpdateAsync(Optional owner As IWin32Window = Nothing,
                                              Optional progress As IProgress(Of Double) = Nothing,
                                              Optional cancellationToken As CancellationToken = Nothing) As Task(Of Boolean)
        ' ConfigureAwait(True) resumes on the captured context, so the SaveFileDialog is created
        ' and shown on the calling UI thread after the page fetch.
        Try
            Await EnsureDownloadUrlAsync(cancellationToken).ConfigureAwait(True)
            Dim fileName = ExtractFileName(DownloadUrl)

            Using dlg As New SaveFileDialog()
                dlg.InitialDirectory = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Downloads")
                dlg.FileName = fileName
                dlg.Filter = filter

                Dim result = If(owner IsNot Nothing, dlg.ShowDialog(owner), dlg.ShowDialog())
                If result <> DialogResult.OK Then Return False

                ' Cancellation during the transfer returns False rather than throwing, because
                ' DownloadUpdateToAsync catches OperationCanceledException.
                Return Await DownloadUpdateToAsync(dlg.FileName, progress, True, cancellationToken).ConfigureAwait(True)
            End Using
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' ConfigureAwait(False) is used throughout because nothing here touches the UI; callers that
    ''' need their context restore it with their own await.
    ''' </summary>
    Private Async Function EnsureDownloadUrlAsync(cancellationToken As CancellationToken) As Task
        If Not String.IsNullOrEmpty(DownloadUrl) Then Return

        ' WaitAsync is outside Try, so a cancelled wait throws OperationCanceledException without
        ' releasing a gate it never took.
        Await _urlResolutionGate.WaitAsync(cancellationToken).ConfigureAwait(False)
        Try
            ' Re-check under the gate — another caller may have resolved it while we waited.
            If Not String.IsNullOrEmpty(DownloadUrl) Then Return

            Dim pageContent As String

            Using request As New HttpRequestMessage(HttpMethod.Get, _updateLink)
                Using response = Await _httpClient.SendAsync(request, cancellationToken).ConfigureAwait(False)
                    response.EnsureSuccessStatusCode()
                    ' SendAsync's default completion option has already buffered the body under
                    ' the token, so this read comes from memory.
                    pageContent = Await response.Content _
                        .ReadAsStringAsync().ConfigureAwait(False)
                End Using
            End Using

            Dim pageMatch = Regex.Match(pageContent, LinkPattern, RegexOptions.IgnoreCase)
            If Not pageMatch.Success Then
                Throw New InvalidOperationException("No download link found for Setup zip file on the page.")
            End If

            Dim resolvedUrl = pageMatch.Groups(1).Value
            If Not resolvedUrl.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then
                resolvedUrl = New Uri(New Uri(_updateLink), resolvedUrl).ToString()
            End If

            DownloadUrl = resolvedUrl
        Finally
            _urlResolutionGate.Release()
        End Try
    End Function

    ''' <summary>
    ''' Async variant of <see cref="DownloadUpdateTo"/>. Uses HttpClient for full cancellation support.
    ''' Honors <paramref name="cancellationToken"/> — a cancellation request during the download
    ''' cooperatively stops the copy loop and deletes the partial file (when created by this call).
    ''' </summary>
    Public Async Function DownloadUpdateToAsync(targetFilePath As String,
                                                Optional progress As IProgress(Of Double) = Nothing,
                                                Optional overwrite As Boolean = True,
                                                Optional cancellationToken As CancellationToken = Nothing) As Task(Of Boolean)
        If String.IsNullOrWhiteSpace(targetFilePath) Then
            Throw New ArgumentException("Target file path must not be null or empty.", NameOf(targetFilePath))
        End If

        If Not overwrite AndAlso File.Exists(targetFilePath) Then
            Throw New IOException($"Target file already exists: {targetFilePath}")
        End If

        ' As in DownloadUpdateTo, this flag limits deletion to a file this call opened.
        Dim partialCreated As Boolean = False
        Try
            Await EnsureDownloadUrlAsync(cancellationToken).ConfigureAwait(False)

            Dim targetDir = Path.GetDirectoryName(targetFilePath)
            If Not String.IsNullOrEmpty(targetDir) AndAlso Not Directory.Exists(targetDir) Then
                Directory.CreateDirectory(targetDir)
            End If

            ' The token reaches the request, each read and each write, so cancellation can stop
            ' the transfer between or during chunks.
            Using response = Await _httpClient.GetAsync(DownloadUrl, HttpCompletionOption.ResponseHeadersRead, cancellationToken).ConfigureAwait(False)
                response.EnsureSuccessStatusCode()
                Dim contentLength = response.Content.Headers.ContentLength
                Dim reportProgress As Boolean = (progress IsNot Nothing AndAlso contentLength.HasValue AndAlso contentLength.Value > 0)
                Using contentStream = Await response.Content.ReadAsStreamAsync().ConfigureAwait(False)
                    ' useAsync opens the file for asynchronous I/O so each WriteAsync does not
                    ' block a thread.
                    Using fileStream As New FileStream(targetFilePath, FileMode.Create, FileAccess.Write, FileShare.None, 81920, useAsync:=True)
                        partialCreated = True
                        Dim buffer(81919) As Byte
                        Dim bytesRead As Long = 0
                        Dim lastReported As Double = -1
                        While True
                            Dim chunk = Await contentStream.ReadAsync(buffer, 0, buffer.Length, cancellationToken).ConfigureAwait(False)
                            If chunk <= 0 Then Exit While
                            Await fileStream.WriteAsync(buffer, 0, chunk, cancellationToken).ConfigureAwait(False)
                            bytesRead += chunk

                            If reportProgress Then
                                Dim current = Math.Round(bytesRead * 100.0 / contentLength.Value, 1)
                                If current <> lastReported Then
                                    lastReported = current
                                    progress.Report(current)
                                End If
                            End If
                        End While
                    End Using
                End Using
            End Using

            If progress IsNot Nothing Then progress.Report(100)
            _downloadComplete = True
            Return True
        Catch ex As OperationCanceledException
            ' Cancellation at the gate, during the request or mid-copy deletes any file this call
            ' opened and reports False instead of throwing.
            TryDeletePartialFile(targetFilePath, partialCreated)
            Return False
        Catch ex As Exception
            ' Other failures delete the partial file the same way and rethrow the original
            ' exception.
            TryDeletePartialFile(targetFilePath, partialCreated)
            Throw
        End Try
    End Function
End Class
