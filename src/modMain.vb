' Holds the program's shared state and helpers. These cover folder and file paths built from the
' executable's directory, and a logger that writes only trace entries. File operations turn lock,
' permission and missing-file failures into trace warnings and let other errors propagate. It also
' handles form placement with dark-skin recoloring, color and image conversion, and
' length-prefixed binary entries for packing files into a stream. Every folder getter builds on
' GetGeneratorPath, and the Safe* helpers report through AddLog. Stream entries must be read back
' in the order they were written, since each is a 32-bit length followed by raw bytes.
Imports System.IO
Imports System.IO.Compression
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Public Module modMain

    Public Const LOG_TAB As String = vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab

    ''' <summary>
    ''' Selects a log target. AddLog writes only Trace entries and returns at once for every other
    ''' member, while ResetLogs deletes one file per member from the Logs folder.
    ''' </summary>
    Public Enum LOG_FILE
        Startup
        Init
        Main
        Category
        Resource
        Database
        Trace
    End Enum

    ''' <summary>
    ''' Compared as a plain string with the first line the update server returns. It is also written
    ''' as the first line of the saved-paths file.
    ''' </summary>
    Public generatorVersion As String = "0.68a"
    ''' <summary>
    ''' Starts as DarkMode, so ShowForm and ShowDialogForm recolor every form unless this is set to
    ''' LightMode before they run.
    ''' </summary>
    Public generatorSkin As SKIN_MODE = SKIN_MODE.DarkMode

    Public Enum SKIN_MODE
        LightMode
        DarkMode
    End Enum

    Public Structure FILE_COPY_DATA
        Public source As String
        Public destination As String
    End Structure

    ''' <summary>
    ''' IsUpToDate tests membership only, so the order of entries doesn't matter there. A new list
    ''' is built on each call.
    ''' </summary>
    Public Function GetVersionHistory() As List(Of String)
        Return {"0.68a",
                "0.68",
                "0.67",
                "0.66",
                "0.65",
                "0.64",
                "0.63",
                "0.62",
                "0.61",
                "0.60",
                "0.59",
                "0.58",
                "0.57",
                "0.56",
                "0.55",
                "0.50"}.ToList
    End Function

    Public serverVersion As String = ""
    Public uptodate As String = "U"
    ''' <summary>
    ''' Result codes: Y when the server's version equals generatorVersion, A when it differs but
    ''' appears in GetVersionHistory, N when it is not listed, and U when nothing could be read.
    ''' Example: a server line of "0.67" is listed, so the result is A. The result and the server's
    ''' string are also kept in the module fields for other code to read.
    ''' </summary>
    Public Function IsUpToDate() As String
        serverVersion = CheckServerVersion()
        ' CheckServerVersion returns Nothing on any failure, and also on an empty response,
        ' because ReadLine then yields Nothing; either case maps to U.
        If Not serverVersion Is Nothing Then
            If generatorVersion = serverVersion Then
                uptodate = "Y"
            Else
                If GetVersionHistory.Contains(serverVersion) Then
                    uptodate = "A"
                Else
                    uptodate = "N"
                End If
            End If
        Else
            uptodate = "U"
        End If
        Return uptodate
    End Function

    ''' <summary>
    ''' Makes two requests: the availability probe, then a read of only the first line of the
    ''' version file. Any exception in the second request, including a timeout or an error status,
    ''' yields Nothing instead of propagating.
    ''' </summary>
    Public Function CheckServerVersion() As String
        If IsUpdateSiteAvailable() Then
            Try
                Dim uVer As String = "http://update-site.example/rmxg.txt"
                Dim srvReq As System.Net.WebRequest
                srvReq = System.Net.WebRequest.Create(uVer)
                ' Uses the machine's configured proxy, so the request follows the same route as
                ' the system's other web traffic.
                srvReq.Proxy = System.Net.WebRequest.GetSystemWebProxy
                Dim sr As System.IO.StreamReader
                Dim strm As System.IO.Stream = srvReq.GetResponse().GetResponseStream()
                sr = New System.IO.StreamReader(strm)
                Dim srv_ver As String = sr.ReadLine()
                sr.Close()
                strm.Close()
                Return srv_ver
            Catch ex As Exception
                Return Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Probes a different file than CheckServerVersion reads. Any failure, including an HTTP error
    ''' status that makes GetResponse throw, returns False.
    ''' </summary>
    Public Function IsUpdateSiteAvailable() As Boolean
        Dim uVer As String = "http://update-site.example/mvg_ver.txt"
        Dim wReq As System.Net.WebRequest = System.Net.WebRequest.Create(uVer)
        wReq.Proxy = System.Net.WebRequest.GetSystemWebProxy
        Try
            Dim wResp As System.Net.WebResponse = wReq.GetResponse()
            wResp.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Letters are lowercased before the lookup, so A-Z pass as well as a-z. Backspace is also
    ''' accepted, which suits key-press filtering. Only ASCII letters and digits pass; an accented
    ''' letter such as é is rejected.
    ''' </summary>
    Public Function IsAlphanumericalChar(e As Char) As Boolean
        Dim alphanumericalstr As String = "abcdefghijklmnopqrstuvwxyz0123456789"
        Return alphanumericalstr.Contains(e.ToString.ToLower) Or e = vbBack
    End Function

    ''' <summary>
    ''' Same as IsAlphanumericalChar, plus the space character.
    ''' </summary>
    Public Function IsAlphanumericalCharSpace(e As Char) As Boolean
        Dim alphanumericalstr As String = "abcdefghijklmnopqrstuvwxyz0123456789 "
        Return alphanumericalstr.Contains(e.ToString.ToLower) Or e = vbBack
    End Function

    ''' <summary>
    ''' Same as IsAlphanumericalChar, plus hyphen and underscore.
    ''' </summary>
    Public Function IsAlphanumericalCharHyphens(e As Char) As Boolean
        Dim alphanumericalstr As String = "-_abcdefghijklmnopqrstuvwxyz0123456789"
        Return alphanumericalstr.Contains(e.ToString.ToLower) Or e = vbBack
    End Function

    ''' <summary>
    ''' Digits and Backspace only; lowercasing has no effect on digits.
    ''' </summary>
    Public Function IsNumericalChar(e As Char) As Boolean
        Dim alphanumericalstr As String = "0123456789"
        Return alphanumericalstr.Contains(e.ToString.ToLower) Or e = vbBack
    End Function

    ''' <summary>
    ''' True for a carriage return or a line feed character.
    ''' </summary>
    Public Function IsLineBreakChar(e As Char) As Boolean
        Return e = vbCr Or e = vbLf Or e = vbCrLf
    End Function

    ''' <summary>
    ''' Writes five separate entries, each stamped by its own AddLog call. The HResult is in hex so
    ''' it can be matched against the codes tested in the Safe* helpers. Nothing is written unless
    ''' file is Trace.
    ''' </summary>
    Public Sub AddExceptionLog(file As LOG_FILE, e As Exception)
        AddLog(file, "..... Version: " & generatorVersion)
        AddLog(file, "..... Message: " & e.Message)
        AddLog(file, "..... HResult: " & e.HResult.ToString("X"))
        AddLog(file, "..... Source: " & e.Source)
        AddLog(file, "..... Stack Trace: " & vbCrLf & e.StackTrace)
    End Sub

    ''' <summary>
    ''' Opens, appends and closes the file on every call, so each line reaches disk at once. The
    ''' Logs folder must already exist; CreateBasicFolders doesn't create it, and the StreamWriter
    ''' constructor throws if the folder is missing.
    ''' </summary>
    Public Sub AddLog(file As LOG_FILE, line As String)
        If file = LOG_FILE.Trace Then
            Dim directory As String = GetGeneratorPath() & "Logs\"
            Dim file_path As String = directory & "trace.log"

            Dim wr As StreamWriter
            If IO.File.Exists(file_path) Then
                wr = New StreamWriter(file_path, True)
            Else
                wr = New StreamWriter(file_path)
            End If

            ' Uses the machine's culture for the short date and long time, so the timestamp layout
            ' varies between systems.
            Dim date_str As String = DateTime.Now.ToShortDateString & " " & DateTime.Now.ToLongTimeString
            wr.WriteLine(date_str & " " & line)
            wr.Close()
        Else
            Return
        End If
    End Sub

    ''' <summary>
    ''' Missing files only add a trace warning through SafeDelete. Those warnings are appended to
    ''' trace.log, which is deleted last, so they vanish with it. Only a missing trace.log leaves
    ''' behind a new file holding that one warning.
    ''' </summary>
    Public Sub ResetLogs()
        Dim dir_path As String = GetLogFolder()

        SafeDelete(dir_path & "startup.log")
        SafeDelete(dir_path & "init.log")
        SafeDelete(dir_path & "main.log")
        SafeDelete(dir_path & "category.log")
        SafeDelete(dir_path & "resource.log")
        SafeDelete(dir_path & "database.log")
        SafeDelete(dir_path & "trace.log")
    End Sub

    Public Function BasicFoldersExist() As Boolean
        ' And evaluates both sides, and both folders must exist for True.
        Return Directory.Exists(GetDatabaseFolder) And Directory.Exists(GetResourceFolder)
    End Function

    ''' <summary>
    ''' All three database files must exist for True; a single missing file gives False.
    ''' </summary>
    Public Function DatabaseFilesExist() As Boolean
        Dim does_exist As Boolean = True
        does_exist = does_exist And File.Exists(GetDatabaseFolder() & "category.dat")
        does_exist = does_exist And File.Exists(GetDatabaseFolder() & "maskcolors.dat")
        does_exist = does_exist And File.Exists(GetDatabaseFolder() & "template.dat")
        Return does_exist
    End Function

    ''' <summary>
    ''' Creates Database, Resources and Resources\Icons under the executable's folder.
    ''' CreateDirectory also makes missing parents, so the Icons call alone would create Resources
    ''' too.
    ''' </summary>
    Public Sub CreateBasicFolders()
        If Not Directory.Exists(GetDatabaseFolder) Then Directory.CreateDirectory(GetDatabaseFolder)
        If Not Directory.Exists(GetResourceFolder) Then Directory.CreateDirectory(GetResourceFolder)
        If Not Directory.Exists(GetIconFolder) Then Directory.CreateDirectory(GetIconFolder)
    End Sub

    ''' <summary>
    ''' Guarantees a trailing backslash, so the other getters can append folder and file names
    ''' directly; for example, C:\App becomes C:\App\.
    ''' </summary>
    Public Function GetGeneratorPath() As String
        Dim generator_path As String = My.Application.Info.DirectoryPath

        If Not Right(generator_path, 1) = "\" Then
            generator_path &= "\"
        End If
        Return generator_path
    End Function

    Public Function GetLogFolder() As String
        Return GetGeneratorPath() & "Logs\"
    End Function

    Public Function GetDatabaseFolder() As String
        Return GetGeneratorPath() & "Database\"
    End Function

    Public Function GetResourceFolder() As String
        Return GetGeneratorPath() & "Resources\"
    End Function

#Region "Surface Data"
    Public Function GetIconFolder() As String
        Return GetResourceFolder() & "Icons\"
    End Function
#End Region

    Public Function GetLogFile() As String
        Return GetGeneratorPath() & "generatorLog.log"
    End Function

    Public Function GetRecentfilesFile() As String
        Return GetGeneratorPath() & "recentFiles.dat"
    End Function

    Public Function GetRecentsetsFile() As String
        Return GetGeneratorPath() & "recentFileSets.dat"
    End Function

    ''' <summary>
    ''' Read by LoadSavedPaths and rewritten in full by SaveSavedPaths.
    ''' </summary>
    Public Function GetSavedPathsFile() As String
        Return GetGeneratorPath() & "recentPaths.dat"
    End Function

    ''' <summary>
    ''' Centers the form over mainForm when one exists. frmMain and frmInit themselves always take
    ''' the system default location. Centering uses the form's current size, so that size must be
    ''' final before the call. The skin is applied before Show, so the form first appears already
    ''' recolored.
    ''' </summary>
    Public Sub ShowForm(form As Form)
        If Not form.Name = "frmMain" And Not form.Name = "frmInit" Then
            If Not mainForm Is Nothing Then
                ' Example: mainForm at X=100 with width 800 and a form of width 300 gives 100 +
                ' 400 - 150 = 350. Int floors half-pixel results.
                Dim px As Integer = Int(mainForm.Location.X + 0.5 * mainForm.Size.Width - 0.5 * form.Width)
                Dim py As Integer = Int(mainForm.Location.Y + 0.5 * mainForm.Size.Height - 0.5 * form.Height)
                ' Windows Forms honors Location at show time only when StartPosition is Manual.
                form.StartPosition = FormStartPosition.Manual
                form.Location = New Point(px, py)
            Else
                form.StartPosition = FormStartPosition.WindowsDefaultLocation
            End If
        Else
            form.StartPosition = FormStartPosition.WindowsDefaultLocation
        End If
        SetSkinMode(form, generatorSkin)
        form.Show()
    End Sub

    ''' <summary>
    ''' Same centering as ShowForm, but applied to every form, including frmMain and frmInit. The
    ''' form is placed over mainForm even when owner is another window, and the call blocks until
    ''' the dialog closes.
    ''' </summary>
    Public Sub ShowDialogForm(form As Form, owner As IWin32Window)
        If Not mainForm Is Nothing Then
            Dim px As Integer = Int(mainForm.Location.X + 0.5 * mainForm.Size.Width - 0.5 * form.Width)
            Dim py As Integer = Int(mainForm.Location.Y + 0.5 * mainForm.Size.Height - 0.5 * form.Height)
            form.StartPosition = FormStartPosition.Manual
            form.Location = New Point(px, py)
        Else
            form.StartPosition = FormStartPosition.WindowsDefaultLocation
        End If
        SetSkinMode(form, generatorSkin)
        form.ShowDialog(owner)
    End Sub

    ''' <summary>
    ''' Opens a web address in the default browser; on Unix through xdg-open, as Mono's
    ''' Process.Start(url) doesn't hand a URL on.
    ''' </summary>
    Public Sub OpenUrl(url As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start("xdg-open", url)
        Else
            Process.Start(url)
        End If
    End Sub

    ''' <summary>
    ''' While this is Nothing, ShowForm and ShowDialogForm fall back to the system default
    ''' placement.
    ''' </summary>
    Public mainForm As frmMain
    Public loadingForm As frmLoading

#Region "Database data"
    Public generatorDatabase As New genDatabase
#End Region

    Public generatorCharacter As New genCharacter
    Public has_loggedOnce As Boolean = False

    Public requiresMainFrameUpdate As Boolean = False

    ''' <summary>
    ''' Re-encodes the image as PNG into a memory stream. Image.FromFile keeps the file open until
    ''' the image is disposed, so the original is disposed right after saving, and the result no
    ''' longer holds the file. The memory stream stays open because GDI+ needs the source stream for
    ''' the image's lifetime. Backslashes become the platform's separator.
    ''' </summary>
    Public Function LoadImage(path As String) As Image
        Try
            Dim bmp_image As Image = Image.FromFile(path.Replace("\", IO.Path.DirectorySeparatorChar))
            Dim ms As New MemoryStream
            bmp_image.Save(ms, ImageFormat.Png)
            bmp_image.Dispose()
            Return Image.FromStream(ms)
        Catch e As Exception
            ' GDI+ raises an out-of-memory HResult for unreadable image data as well as for real
            ' memory shortage. Either case is logged and returns Nothing, so callers must check
            ' for Nothing. Every other error propagates.
            If e.HResult = &H8007000E Then
                AddLog(LOG_FILE.Trace, "WARNING - modMain.LoadImage -  OutOfMemory Exception for " & path)
            Else
                Throw
            End If
            Return Nothing
        End Try
    End Function

#Region "Safe File access"
    ''' <summary>
    ''' Returns Nothing after logging when another process holds the file, so callers must check for
    ''' Nothing. Other failures propagate. An existing file is overwritten, not appended.
    ''' </summary>
    Public Function GetSafeStreamWriter(path As String) As StreamWriter
        Dim writer As StreamWriter = Nothing
        Try
            writer = New StreamWriter(path)
        Catch e As Exception
            If e.HResult = &H80070020 Then
                AddLog(LOG_FILE.Trace, "WARNING - modMain.GetSafeStreamWriter - File used by another process for " & path)
            Else
                Throw
            End If
        End Try
        Return writer
    End Function

    ''' <summary>
    ''' First tries a non-recursive delete. Only on "directory not empty" (80070091, or under Mono,
    ''' whose HResult differs, an IOException while the directory still holds entries) does it
    ''' delete recursively. A lock or access denial in that second step is logged and swallowed and
    ''' may leave the directory partly removed.
    ''' </summary>
    Public Sub SafeDirectoryRemoval(path As String)
        Try
            ' A missing directory is only logged and is not treated as an error.
            If Directory.Exists(path) Then
                Directory.Delete(path)
            Else
                AddLog(LOG_FILE.Trace, "WARNING - modMain.SafeDirectoryRemoval - Directory doesn't exist : " & path)
            End If
        Catch e As Exception
            If e.HResult = &H80070091 OrElse (TypeOf e Is IOException AndAlso Directory.EnumerateFileSystemEntries(path).Any()) Then
                AddLog(LOG_FILE.Trace, "WARNING - modMain.SafeDirectoryRemoval - Directory wasn't empty : " & path)
                Try
                    Directory.Delete(path, True)
                Catch e2 As Exception
                    If e2.HResult = &H80070020 Then
                        AddLog(LOG_FILE.Trace, "WARNING - modMain.SafeDirectoryRemoval - Directory used by another process : " & path)
                    ElseIf e2.HResult = &H80070005 Then
                        AddLog(LOG_FILE.Trace, "WARNING - modMain.SafeDirectoryRemoval - Read-only files in directory cannot be removed : " & path)
                    Else
                        Throw
                    End If
                End Try
            Else
                Throw
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A missing file, a file locked by another process and an access-denied file each produce only
    ''' a trace warning; any other error propagates. Access denied covers permission failures as
    ''' well as read-only files, all logged under the read-only message.
    ''' </summary>
    Public Sub SafeDelete(path As String)
        Try
            If File.Exists(path) Then
                File.Delete(path)
            Else
                AddLog(LOG_FILE.Trace, "WARNING - modMain.SafeDelete - File doesn't exist : " & path)
            End If
        Catch e As Exception
            If e.HResult = &H80070020 Then
                AddLog(LOG_FILE.Trace, "WARNING - modMain.SafeDelete - File used by another process : " & path)
            ElseIf e.HResult = &H80070005 Then
                AddLog(LOG_FILE.Trace, "WARNING - modMain.SafeDelete - Read-only file : " & path)
            Else
                Throw
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies one file at a time in list order, overwriting destinations. An error that SafeCopy
    ''' rethrows stops the loop, so later files are left uncopied.
    ''' </summary>
    Public Sub SequentialFileCopy(files_to_copy As List(Of FILE_COPY_DATA))
        For i As Integer = 0 To files_to_copy.Count - 1
            SafeCopy(files_to_copy(i).source, files_to_copy(i).destination, True)
        Next
    End Sub

    ''' <summary>
    ''' Copy order is not defined. Parallel.For returns only after every copy ends, and rethrows
    ''' failures from SafeCopy wrapped in an AggregateException. The bar advances by one per file
    ''' once the copies have ended, on the caller's thread, so its Maximum should equal the list
    ''' count.
    ''' </summary>
    Public Sub ParallelFileCopy(files_to_copy As List(Of FILE_COPY_DATA), Optional pbar As ProgressBar = Nothing)
        Threading.Tasks.Parallel.For(0, files_to_copy.Count,
                                     Sub(i)
                                         SafeCopy(files_to_copy(i).source, files_to_copy(i).destination, True)
                                     End Sub)
        If Not pbar Is Nothing Then
            pbar.Value += files_to_copy.Count
        End If
    End Sub

    ''' <summary>
    ''' A missing source and a locked destination are logged and skipped. Other errors, such as a
    ''' missing destination folder or overwrite being False with an existing target, propagate to
    ''' the caller.
    ''' </summary>
    Public Sub SafeCopy(sourceFileName As String, destFileName As String, overwrite As Boolean)
        Try
            If File.Exists(sourceFileName) Then
                File.Copy(sourceFileName, destFileName, overwrite)
            Else
                AddLog(LOG_FILE.Trace, "WARNING - modMain.SafeCopy - Source File doesn't exist : " & sourceFileName)
            End If
        Catch e As Exception
            If e.HResult = &H80070020 Then
                AddLog(LOG_FILE.Trace, "WARNING - modMain.SafeCopy - Destination File used by another process : " & destFileName)
            Else
                Throw
            End If
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' A checkerboard brush shared across the program and rebuilt by CreateAlphaBrush, which
    ''' disposes the previous brush first.
    ''' </summary>
    Public alphaBrush As TextureBrush
    Public custom_colors As Integer()

    ''' <summary>
    ''' Builds a tile two squares wide and two high, each square tile_size pixels, with light gray
    ''' on one diagonal and white on the other. As a TextureBrush it repeats across any filled area.
    ''' Example: tile_size 8 gives a 16x16 bitmap with gray squares at (0,0) and (8,8).
    ''' </summary>
    Public Sub CreateAlphaBrush(tile_size As Integer)
        Dim bmp As New Bitmap(tile_size * 2, tile_size * 2)
        Dim bmg As Graphics = Graphics.FromImage(bmp)

        Dim gray_brush As Brush = New SolidBrush(Color.LightGray)
        Dim white_brush As Brush = New SolidBrush(Color.White)

        bmg.FillRectangle(gray_brush, New Rectangle(0, 0, tile_size, tile_size))
        bmg.FillRectangle(white_brush, New Rectangle(tile_size, 0, tile_size, tile_size))
        bmg.FillRectangle(white_brush, New Rectangle(0, tile_size, tile_size, tile_size))
        bmg.FillRectangle(gray_brush, New Rectangle(tile_size, tile_size, tile_size, tile_size))

        bmg.Dispose()
        gray_brush.Dispose()
        white_brush.Dispose()

        ' Disposing the old brush before replacing it keeps repeated calls from accumulating GDI
        ' handles.
        If alphaBrush IsNot Nothing Then alphaBrush.Dispose()
        alphaBrush = New TextureBrush(bmp)
        bmp.Dispose()
    End Sub

#Region "Main Skin methods"
    ''' <summary>
    ''' DarkMode gives the form and, recursively, its controls a dark back color and a light fore
    ''' color; inputs and lists take a lighter dark shade. Colors that are not system colors (a
    ''' red warning, a transparent label) are kept. Whenever code later puts a system text color
    ''' back (e.g. SystemColors.ControlText after a red warning), the light one replaces it.
    ''' LightMode leaves the system's colors.
    ''' </summary>
    Public Sub SetSkinMode(form As Control, mode As SKIN_MODE)
        If mode = SKIN_MODE.LightMode Then Exit Sub
        Dim light As Color = Color.Gainsboro
        ' Walks the control tree breadth-first with a queue, so deep nesting never adds call-stack
        ' depth.
        Dim controls As New Queue(Of Control)({form})
        While controls.Count > 0
            Dim c As Control = controls.Dequeue()
            If c.BackColor.IsSystemColor Then
                If TypeOf c Is TextBoxBase OrElse TypeOf c Is ListControl OrElse TypeOf c Is ListView Then
                    c.BackColor = Color.FromArgb(55, 55, 60)
                Else
                    c.BackColor = Color.FromArgb(37, 37, 40)
                End If
            End If
            ' Themed buttons and tab pages would otherwise keep the light system background.
            If TypeOf c Is ButtonBase Then CType(c, ButtonBase).UseVisualStyleBackColor = False
            If TypeOf c Is TabPage Then CType(c, TabPage).UseVisualStyleBackColor = False
            If c.ForeColor.IsSystemColor Then c.ForeColor = light
            ' Setting ForeColor inside the handler raises the event again, but Gainsboro isn't a
            ' system color, so the second pass changes nothing. The handler stays attached for the
            ' control's lifetime, and each further call on the same form adds another one.
            AddHandler c.ForeColorChanged, Sub(sender, e)
                                               Dim changed As Control = sender
                                               If changed.ForeColor.IsSystemColor Then changed.ForeColor = light
                                           End Sub
            ' Only children present now are queued; controls added to the form later are not
            ' recolored.
            For Each child As Control In c.Controls
                controls.Enqueue(child)
            Next
        End While
    End Sub
#End Region

    ''' <summary>
    ''' Hue is in degrees from 0 to 360; Saturation and Lightness run from 0 to 1, the ranges
    ''' Color.GetHue, GetSaturation and GetBrightness return.
    ''' </summary>
    Public Structure HSL_Color
        Public Hue As Double
        Public Saturation As Double
        Public Lightness As Double
    End Structure

#Region "Color Conversion"
    ''' <summary>
    ''' Returns each distinct ARGB value once, in the order pixels first show it, scanning row by
    ''' row; Nothing gives an empty list. The copy is locked as 32bpp ARGB, whose bytes lie in
    ''' memory as blue, green, red, alpha, hence the reversed offsets. At four bytes per pixel, each
    ''' row's stride equals width x 4, so a plain pixel index times 4 reaches every pixel.
    ''' </summary>
    Public Function GetColorsFromImage(img As Image) As List(Of Color)
        If Not img Is Nothing Then
            Dim btm As New Bitmap(img)
            ' Lock the bitmap's bits.
            Dim bmp_data As BitmapData = btm.LockBits(
                                        New Rectangle(0, 0, btm.Width, btm.Height),
                                        ImageLockMode.ReadOnly,
                                        PixelFormat.Format32bppArgb)

            ' Get the address of the first line.
            Dim ptr As IntPtr = bmp_data.Scan0

            ' Declare an array to hold the bytes of the bitmap.
            Dim bytes_count As Integer = Math.Abs(bmp_data.Stride) * bmp_data.Height
            Dim rgb_values(bytes_count - 1) As Byte

            ' Copy the RGB values into the array.
            Marshal.Copy(ptr, rgb_values, 0, rgb_values.Length)

            ' Unlock the bits.
            btm.UnlockBits(bmp_data)
            Dim colors_list As New List(Of Color)
            Dim colors_int_list As New List(Of Integer)
            Dim different_colors_hash As New HashSet(Of Color)

            Dim pixels_count As Integer = btm.Width * btm.Height
            For pixels As Integer = 0 To pixels_count - 1
                Dim offset As Integer = pixels * 4
                Dim pixel_color As Color = Color.FromArgb(rgb_values(offset + 3),
                                                          rgb_values(offset + 2),
                                                          rgb_values(offset + 1),
                                                          rgb_values(offset)
                                                          )
                Dim pixel_color_int As Integer = pixel_color.ToArgb
                ' Colors are compared by their ToArgb integer rather than as Color values. Color
                ' equality also compares names, so a named color and an unnamed one with the same
                ' channels would otherwise count twice.
                If Not colors_int_list.Contains(pixel_color_int) Then
                    colors_int_list.Add(pixel_color_int)
                    colors_list.Add(pixel_color)
                End If

            Next

            btm.Dispose()
            Return colors_list
        Else
            Return New List(Of Color)
        End If

    End Function
#End Region

#Region "Stream File Handling"

    ''' <summary>
    ''' Writes one entry: a four-byte length, then the GZip bytes. A missing file writes only a zero
    ''' length, which the readers treat as no content. Closing the GZipStream before ToArray flushes
    ''' the final compressed block. MemoryStream.ToArray still works after the stream has been
    ''' closed. A copy of the compressed bytes is also saved beside the source as path.gz.
    ''' </summary>
    Public Sub WriteCompressedFileToStream(ByRef strmb As BinaryWriter,
                                path As String)
        If File.Exists(path) Then

            Dim fs_read As New FileStream(path, FileMode.Open, FileAccess.Read)
            Dim strm As New MemoryStream
            Dim gz_strm As New GZipStream(strm, CompressionMode.Compress)

            fs_read.CopyTo(gz_strm)
            gz_strm.Close()
            Dim compressed() As Byte = strm.ToArray

            strmb.Write(compressed.Length)
            strmb.BaseStream.Write(compressed, 0, compressed.Length)

            ' WRITE FILE DEBUG
            Using compressedFileStream = New System.IO.FileStream(path & ".gz", System.IO.FileMode.Create, System.IO.FileAccess.Write)
                compressedFileStream.Write(compressed, 0, compressed.Length)
            End Using

            strm.Close()
            fs_read.Close()
        Else
            strmb.Write(0)
        End If
    End Sub

    ''' <summary>
    ''' Same entry layout as the compressed writer, but uncompressed. Example: a 1,500-byte file
    ''' adds 4 + 1,500 bytes. An existing empty file also writes a zero length, so readers can't
    ''' tell it apart from a missing one.
    ''' </summary>
    Public Sub WriteFileToStream(ByRef strmb As BinaryWriter,
                                path As String)
        If File.Exists(path) Then

            Dim fs_read As New FileStream(path, FileMode.Open, FileAccess.Read)
            Dim content(fs_read.Length - 1) As Byte

            fs_read.Read(content, 0, fs_read.Length)

            strmb.Write(content.Length)
            strmb.BaseStream.Write(content, 0, content.Length)

            fs_read.Close()
        Else
            strmb.Write(0)
        End If
    End Sub

    ''' <summary>
    ''' Reads one entry written by WriteFileToStream and returns its bytes, or Nothing for a zero
    ''' length. The stream must sit at an entry's length prefix, or the next four bytes are misread
    ''' as a length.
    ''' </summary>
    Public Function ReadFileFromStream(ByRef strm As BinaryReader) As Byte()
        Dim length As Integer = strm.ReadInt32
        If length > 0 Then
            Dim content(length - 1) As Byte
            strm.BaseStream.Read(content, 0, length)
            Return content
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Reads one entry written by WriteCompressedFileToStream and writes the decompressed bytes to
    ''' path. FileMode.CreateNew makes this throw if path already exists, unlike
    ''' WriteFileFromStream, which overwrites. A zero length writes no file but still consumes the
    ''' prefix, keeping the stream at the next entry.
    ''' </summary>
    Public Sub WriteCompressedFileFromStream(ByRef strmb As BinaryReader,
                                path As String)
        Dim length As Integer = strmb.ReadInt32
        If length > 0 Then
            Dim content(length - 1) As Byte
            strmb.BaseStream.Read(content, 0, length)
            Dim strm As New MemoryStream(content)
            Dim gz_strm As New GZipStream(strm, CompressionMode.Decompress)

            Dim decompressed_strm As New MemoryStream
            gz_strm.CopyTo(decompressed_strm)
            Dim decompressed() As Byte = decompressed_strm.ToArray
            Using outputFileStream = New System.IO.FileStream(path, System.IO.FileMode.CreateNew, System.IO.FileAccess.Write)
                'Decompression
                outputFileStream.Write(decompressed, 0, decompressed.Length)
            End Using

            gz_strm.Close()
            strm.Close()
        End If
    End Sub

    ''' <summary>
    ''' Uncompressed counterpart of WriteCompressedFileFromStream. FileMode.Create replaces an
    ''' existing file, and a zero length creates nothing.
    ''' </summary>
    Public Sub WriteFileFromStream(ByRef strmb As BinaryReader,
                                path As String)
        Dim length As Integer = strmb.ReadInt32
        If length > 0 Then
            Dim content(length - 1) As Byte
            strmb.BaseStream.Read(content, 0, length)

            Using outputFileStream = New System.IO.FileStream(path, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                outputFileStream.Write(content, 0, content.Length)
            End Using

        End If
    End Sub


    ''' <summary>
    ''' Writes bytes to path unchanged and replaces any existing file; bytes must not be Nothing.
    ''' </summary>
    Public Sub WriteImageFromBytes(path As String, bytes() As Byte)
        Using outputFileStream = New System.IO.FileStream(path, System.IO.FileMode.Create, System.IO.FileAccess.Write)
            outputFileStream.Write(bytes, 0, bytes.Length)
        End Using
    End Sub

    ''' <summary>
    ''' Decodes the bytes, then draws them onto a new Bitmap, so the returned image no longer
    ''' depends on the MemoryStream and that stream can be closed. The caller owns the returned
    ''' bitmap.
    ''' </summary>
    Public Function GetImageFromBytes(bytes() As Byte) As Image
        Dim ms As New MemoryStream(bytes)
        Dim sourceImage As Image = Image.FromStream(ms)

        Dim newBitmap As New Bitmap(sourceImage.Width, sourceImage.Height)
        Dim newGraphics As Graphics = Graphics.FromImage(newBitmap)
        newGraphics.DrawImage(sourceImage, New Point(0, 0))
        newGraphics.Dispose()

        ms.Close()
        sourceImage.Dispose()
        Return newBitmap
    End Function

    ''' <summary>
    ''' CreateDirectory on an existing folder does nothing anyway; the check only skips the call.
    ''' </summary>
    Public Sub SafeDirectoryCreation(path As String)
        If Not Directory.Exists(path) Then
            Directory.CreateDirectory(path)
        End If
    End Sub

    ''' <summary>
    ''' q_temp is the upper and p the lower channel bound from the HSL formulas, and each channel is
    ''' sampled by QqhToRgb at hue offsets of +120, 0 and -120 degrees. Zero saturation gives a gray
    ''' equal to lightness. Example: H=0, S=1, L=0.5 gives q_temp=1 and p=0; g=1, b=0 and r=0, so
    ''' the color is (255,0,0).
    ''' </summary>
    Public Function HSL_To_RGB(HSL_col As HSL_Color) As Color
        Dim Hue As Double = HSL_col.Hue
        Dim Saturation As Double = HSL_col.Saturation
        Dim Lightness As Double = HSL_col.Lightness

        Dim r As Double
        Dim g As Double
        Dim b As Double
        Dim p As Double

        Dim q_temp As Double
        If Lightness <= 0.5 Then q_temp = Lightness * (1 + Saturation) Else q_temp = Lightness + Saturation - Lightness * Saturation
        p = 2 * Lightness - q_temp
        If Saturation = 0 Then
            g = Lightness
            b = Lightness
            r = Lightness
        Else
            g = QqhToRgb(p, q_temp, Hue + 120)
            b = QqhToRgb(p, q_temp, Hue)
            r = QqhToRgb(p, q_temp, Hue - 120)
        End If
        ' g, b and r are passed as the red, green and blue arguments. Int truncates, so 0.5
        ' becomes 127, not 128.
        Return Color.FromArgb(Int(g * &HFF), Int(b * &HFF), Int(r * &HFF))
    End Function

    ''' <summary>
    ''' Uses Color's built-in conversion, in which GetBrightness is HSL lightness. A round trip
    ''' through HSL_To_RGB can come back one step lower per channel because of truncation.
    ''' </summary>
    Public Function RGB_To_HSL(RGBcol As Color) As HSL_Color
        Dim HSL_col As HSL_Color

        HSL_col.Hue = RGBcol.GetHue
        HSL_col.Lightness = RGBcol.GetBrightness
        HSL_col.Saturation = RGBcol.GetSaturation

        Return HSL_col
    End Function

    ''' <summary>
    ''' Piecewise-linear ramp: rises from q1 to q2 over 0-60 degrees, holds q2 until 180, falls back
    ''' to q1 by 240, then holds q1. Hue is wrapped only once, so inputs from -360 to 720 land in
    ''' range. Exactly 360 is not wrapped and returns q1, the same result as 0.
    ''' </summary>
    Private Function QqhToRgb(ByVal q1 As Double, ByVal q2 As Double,
        ByVal hue As Double) As Double
        If hue > 360 Then
            hue -= 360
        ElseIf hue < 0 Then
            hue += 360
        End If

        If hue < 60 Then
            Return q1 + (q2 - q1) * hue / 60
        End If
        If hue < 180 Then
            Return q2
        End If
        If hue < 240 Then
            Return q1 + (q2 - q1) * (240 - hue) / 60
        End If

        Return q1
    End Function

    ''' <summary>
    ''' Draws a five-sided marker peaking at (shift, 0), with its sides dropping to height shift at
    ''' both edges and a flat bottom. It is filled with color and outlined in black. When selected,
    ''' it adds a red outline one pixel inside and a black one two pixels inside. The caller owns
    ''' the returned bitmap.
    ''' </summary>
    Public Function GetSliderImage(color As Color, width As Integer, height As Integer, shift As Integer, is_selected As Boolean) As Image
        Dim bmp As New Bitmap(width, height)
        Dim bmg As Graphics = Graphics.FromImage(bmp)
        Dim path As New GraphicsPath
        Dim right As Integer = width - 1
        Dim bottom As Integer = height - 1

        path.AddLine(New Point(shift, 0), New Point(0, shift))
        path.AddLine(New Point(0, shift), New Point(0, bottom))
        path.AddLine(New Point(0, bottom), New Point(right, bottom))
        path.AddLine(New Point(right, bottom), New Point(right, shift))
        path.AddLine(New Point(right, shift), New Point(shift, 0))

        Dim brush As New SolidBrush(color)
        bmg.FillPath(brush, path)
        brush.Dispose()
        bmg.DrawPath(Pens.Black, path)
        If is_selected Then
            bmg.DrawPath(Pens.Black, path)

            bmg.DrawLine(Pens.Red, New Point(shift, 1), New Point(1, shift))
            bmg.DrawLine(Pens.Red, New Point(1, shift), New Point(1, bottom - 1))
            bmg.DrawLine(Pens.Red, New Point(1, bottom - 1), New Point(right - 1, bottom - 1))
            bmg.DrawLine(Pens.Red, New Point(right - 1, bottom - 1), New Point(right - 1, shift))
            bmg.DrawLine(Pens.Red, New Point(right - 1, shift), New Point(shift, 1))

            bmg.DrawLine(Pens.Black, New Point(shift, 2), New Point(2, shift))
            bmg.DrawLine(Pens.Black, New Point(2, shift), New Point(2, bottom - 2))
            bmg.DrawLine(Pens.Black, New Point(2, bottom - 2), New Point(right - 2, bottom - 2))
            bmg.DrawLine(Pens.Black, New Point(right - 2, bottom - 2), New Point(right - 2, shift))
            bmg.DrawLine(Pens.Black, New Point(right - 2, shift), New Point(shift, 2))

        End If
        bmg.Dispose()
        path.Dispose()
        Return bmp
    End Function


#End Region

#Region "Rectangle collisions"
    ''' <summary>
    ''' Strict comparisons, so rectangles that only share an edge don't overlap. Example: X=0 with
    ''' width 10 against X=10 with width 5 gives 0 + 10 &gt; 10 false, so False.
    ''' </summary>
    Public Function Overlap(rectangle1 As Rectangle, rectangle2 As Rectangle) As Boolean
        Dim overlaps As Boolean = True
        If Not rectangle1.X + rectangle1.Width > rectangle2.X Then overlaps = False
        If Not rectangle2.X + rectangle2.Width > rectangle1.X Then overlaps = False
        If Not rectangle1.Y + rectangle1.Height > rectangle2.Y Then overlaps = False
        If Not rectangle2.Y + rectangle2.Height > rectangle1.Y Then overlaps = False

        Return overlaps
    End Function
#End Region

#Region "Saved Paths"

    ''' <summary>
    ''' Templates_Exports stays Nothing until LoadSavedPaths runs, so SaveSavedPaths needs a load
    ''' first.
    ''' </summary>
    Public savedPaths As SAVED_PATHS
    Public Structure SAVED_PATHS
        Public Templates_Exports As Dictionary(Of String, String)
    End Structure

    ''' <summary>
    ''' File layout: a version line, a count line, then key and path lines in pairs. The version
    ''' line is read only to move past it. Val turns a blank or non-numeric count into 0, so the
    ''' loop adds nothing. A duplicate key keeps its first path. A missing file is replaced at once
    ''' by a new empty one.
    ''' </summary>
    Public Sub LoadSavedPaths()
        savedPaths = New SAVED_PATHS
        savedPaths.Templates_Exports = New Dictionary(Of String, String)

        If File.Exists(GetSavedPathsFile) Then
            Using reader As New StreamReader(GetSavedPathsFile)

                Dim version As Integer = Val(reader.ReadLine)

                Dim templates_count As Integer = Val(reader.ReadLine)
                For i As Integer = 1 To templates_count
                    Dim template_key As String = reader.ReadLine
                    Dim export_path As String = reader.ReadLine
                    If Not savedPaths.Templates_Exports.ContainsKey(template_key) Then
                        savedPaths.Templates_Exports.Add(template_key, export_path)
                    End If
                Next

            End Using
        Else
            ' savedPaths is empty at this point, so this writes a version line and a count of 0.
            SaveSavedPaths()
        End If
    End Sub

    ''' <summary>
    ''' Keeps only entries whose template key the database still holds, so paths for removed
    ''' templates are pruned on each save. Example: three saved paths, one template removed, writes
    ''' a count of 2 followed by four lines. Keys and paths must not contain line breaks, since each
    ''' is read back as a single line.
    ''' </summary>
    Public Sub SaveSavedPaths()
        Dim templatesExports_dic As New Dictionary(Of String, String)
        For Each path In savedPaths.Templates_Exports
            If generatorDatabase.TemplatesContainKey(path.Key) Then
                templatesExports_dic.Add(path.Key, path.Value)
            End If
        Next
        Using writer As New StreamWriter(GetSavedPathsFile)
            writer.WriteLine(generatorVersion)
            writer.WriteLine(templatesExports_dic.Count)
            For Each path In templatesExports_dic
                writer.WriteLine(path.Key)
                writer.WriteLine(path.Value)
            Next

        End Using
    End Sub
#End Region

#Region "File History import/export"
    ''' <summary>
    ''' Every field is a reference type and starts as Nothing, so whatever fills this must create
    ''' each dictionary and the list before adding to them.
    ''' </summary>
    Public Structure RXGE2
        Public templates As Dictionary(Of String, genTemplate)
        Public resources As Dictionary(Of String, genResource)
        Public resource_files As Dictionary(Of String, Byte())
        Public imported_version As String
        Public error_list As List(Of String)
    End Structure
#End Region

End Module
