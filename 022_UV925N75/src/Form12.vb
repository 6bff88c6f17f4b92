' Hosts a utility window that moves parcel extract files between a configured server and the local
' data directory, and launches a separate update program. Each transfer button first calls
' Validate_Startup, which reads connection settings from the MUNIS section of the INI file into
' private fields and sets go_to_exit when a required value is missing. The handler then writes an
' FTP script and a batch file into the current directory, runs the batch with Shell, waits for it,
' and overwrites the script. ran_from_munis links the download and update steps: the update button
' asks for confirmation unless a download completed in this session. Download, Upload and List do
' similar transfers through FtpWebRequest, and Main picks one of them from an argument array.
Imports System.IO.Path
Imports System.Net
Public Class Form12

    '-------------------------------------------------------------
    '         Form12 = Munis Utilities
    '-------------------------------------------------------------

    Public Abort As Integer
    Public ErStat As Integer
    Public ErMsg As String
    Public EOFile As Integer
    Public Eoc As Integer
    Public temp_selfil_line As String
    Public temp_chain_selfil_line As String
    Public b_max_base_rcds As Integer
    Public b_processed_count As Integer
    Public record_not_found As Boolean
    Public user_abort As Boolean
    Public u011_pathfile As String
    Public u011_file_id As String
    Public u011_key_nr As Short
    Public u011_low_value As String
    Public u011_high_value As String
    Public u011_find_nr As Short
    Public u011_sample_rate As Short
    Public u011_current_selfil As Short
    Public u011_chain_selfil As Short
    Public u011_sales_ratio_report As Short

    Dim Gl_DB As New btrnet.Acc

    Public op_code As Short
    Public b_series_card_present As Boolean
    Public listbox_index As Integer
    Public which_card As Short
    Public num_series_card As Integer = 1
    ''' <summary>
    ''' Set by Validate_Startup or Button_Update_Click when a setting or the update executable is
    ''' missing, and cleared only in Form12_Load; the transfer buttons check it right after
    ''' Validate_Startup returns.
    ''' </summary>
    Dim go_to_exit As Boolean
    Dim MunisServer As String
    ''' <summary>
    ''' True means transfers go through FTP; False when SERVER_NAME is "WINDOWS", in which case
    ''' MunisDir is treated as a directory path and files are copied with COPY.
    ''' </summary>
    Dim MunisUnix As Boolean
    Dim MunisUser As String
    Dim MunisDir As String
    ''' <summary>
    ''' After validation this holds either "" or "-v ", and it is placed directly before "-s:", so
    ''' it carries its own trailing space.
    ''' </summary>
    Dim MunisVerbose As String
    Public MunisPassword As String
    ''' <summary>
    ''' Script and batch names are relative, so they are created in the process's current directory,
    ''' which is also where Shell runs them.
    ''' </summary>
    Dim FrmMunis_ftp As String = "FrmMunis.ftp"
    Dim FrmMunis_bat As String = "FrmMunis.bat"
    ''' <summary>
    ''' Shared writer reused for every generated script; each use closes it before the batch is run.
    ''' </summary>
    Dim sw As System.IO.StreamWriter
    Dim ToMunis_ftp As String = "ToMunis.ftp"
    Dim ToMunis_bat As String = "ToMunis.bat"
    ''' <summary>
    ''' Set only after a download batch finishes; Button_Update_Click uses it to decide whether to
    ''' ask for confirmation.
    ''' </summary>
    Dim ran_from_munis As Boolean
    Dim UpdMunis_bat As String = "UpdMunis.bat"
    ''' <summary>
    ''' Private and set only here, so the batch and FTP-script path is the one the download button
    ''' follows.
    ''' </summary>
    Dim dos_ftp As Boolean = True

    Private Sub Form12_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Me.SetDesktopLocation(0, 0)
            go_to_exit = False
            ran_from_munis = False
        Catch ex As Exception
            MsgBox("Form7 Load rtn failed: " & ex.ToString)
        End Try

    End Sub
    Private Sub Button_Quit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Quit.Click

        'Exit button pressed
        Try
            Process_Quit()
        Catch ex As Exception
            MsgBox("Button_Quit_Click rtn failed: " & ex.ToString)
        End Try
    End Sub
    Sub Process_Quit()

        Try
            ' Brings Form1 back to the top-left corner, refreshes its list and restores the
            ' selection from Form1.return_ul before this form closes.
            Form1.SetDesktopLocation(0, 0)
            Form1.Visible = True
            Form1.Activate()
            Form1.Populate_List_Box()
            Form1.ListBox1.SelectedIndex() = Form1.return_ul
            ' Close is called only while the form is visible, because Process_Quit can also run
            ' from a button handler after validation fails.
            If Me.Visible = True Then
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox("Process_Quit rtn failed: " & ex.ToString)
        End Try

    End Sub

    Private Sub Button_From_Munis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_From_Munis.Click

        'Button to get parcel.txt, legal.txt, and names.txt files from the Munis server 
        Try

            ' Must run first: it fills MunisServer, MunisUser, MunisDir, MunisVerbose and
            ' MunisPassword, which every script line below depends on.
            Validate_Startup()
            If go_to_exit = True Then
                Process_Quit()
                Exit Sub
            End If

            If dos_ftp = False Then
                Download("ftp://ftp.vendor.example/")
                MsgBox("Wait")
                Exit Sub
            End If

            'Create FrmMunis.ftp input file for the DOS FTP command
            If MunisUnix = True Then
                If IO.File.Exists(FrmMunis_ftp) Then
                    IO.File.Delete(FrmMunis_ftp)
                End If
                sw = New System.IO.StreamWriter(FrmMunis_ftp)
                ' FTP -s reads one command per line; after "open", the next two lines answer the
                ' user and password prompts.
                sw.WriteLine("open " & MunisServer)
                sw.WriteLine(MunisUser)
                sw.WriteLine(MunisPassword)
                sw.WriteLine("cd " & MunisDir)
                ' Binary mode makes the files transfer byte for byte instead of having line
                ' endings converted.
                sw.WriteLine("bin")
                sw.WriteLine("get parcel.txt")
                sw.WriteLine("get legal.txt")
                sw.WriteLine("get names.txt")
                sw.WriteLine("quit")
                sw.Close()
            End If

            If IO.File.Exists(FrmMunis_bat) Then
                IO.File.Delete(FrmMunis_bat)
            End If
            sw = New System.IO.StreamWriter(FrmMunis_bat)
            If MunisUnix = True Then
                sw.WriteLine("CLS")
                sw.WriteLine("REM Delete old Munis extract files")
                ' Deleting the local copies first means a failed "get" leaves no stale file for
                ' the later COPY lines to pick up.
                sw.WriteLine("DEL parcel.txt")
                sw.WriteLine("DEL legal.txt")
                sw.WriteLine("DEL names.txt")
                sw.WriteLine("PAUSE")
                sw.WriteLine("REM Get files from Munis server")
                sw.WriteLine("FTP " & MunisVerbose & "-s:" & FrmMunis_ftp)
                sw.WriteLine("PAUSE")
                sw.WriteLine("REM Copy Munis extract files to Univers DAT directory")
                ' data_path is concatenated directly, so it must already end in a separator; for
                ' example, "C:\DATA\" gives "C:\DATA\parcel.txt".
                sw.WriteLine("COPY parcel.txt " & Form1.data_path & "parcel.txt")
                sw.WriteLine("COPY legal.txt " & Form1.data_path & "legal.txt")
                sw.WriteLine("COPY names.txt " & Form1.data_path & "names.txt")
                sw.WriteLine("PAUSE")
            Else
                sw.WriteLine("CLS")
                sw.WriteLine("REM Copy Munis extract files to Univers DAT directory")
                ' MunisDir already ends in a backslash here because Validate_Startup appends one
                ' in the copy mode.
                sw.WriteLine("COPY " & MunisDir & "parcel.txt " & Form1.data_path & "parcel.txt")
                sw.WriteLine("COPY " & MunisDir & "legal.txt " & Form1.data_path & "legal.txt")
                sw.WriteLine("COPY " & MunisDir & "names.txt " & Form1.data_path & "names.txt")
                sw.WriteLine("PAUSE")
            End If
            sw.Close()
            ' With Wait set to True, Shell blocks until the batch window closes after its PAUSE
            ' lines, so the cleanup below runs only after FTP has finished reading the script.
            Shell(FrmMunis_bat, vbNormalFocus, True)

            'delete FrmMunis.ftp because it contains a password
            If MunisUnix = True Then
                If IO.File.Exists(FrmMunis_ftp) Then
                    IO.File.Delete(FrmMunis_ftp)
                End If
                ' The script is recreated with just one empty line, so the password no longer
                ' remains in it.
                sw = New System.IO.StreamWriter(FrmMunis_ftp)
                sw.WriteLine("")
                sw.Close()
            End If

            ran_from_munis = True
            MsgBox("Transfer of files from Munis server complete")

        Catch ex As Exception
            MsgBox("Button_From_Munis_Click rtn failed: " & ex.ToString)
        End Try
    End Sub

    Private Sub Button_Update_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Update.Click

        Try

            'If the munis data exchange module is not installed on this computer, display message and exit
            If Len(Dir(Form1.exe_path & Form1.rtn.munis_upd_exe, FileAttribute.Normal)) = 0 Then
                MsgBox("Munis Data Exchange modules are not installed on this system")
                go_to_exit = True
                Exit Sub
            End If

            'Give the user the option to exit
            If ran_from_munis = False Then
                ' Yes falls through to the launch and No leaves the form as it is.
                Dim response As MsgBoxResult = MsgBox("Continue [Y/N]?", MsgBoxStyle.YesNo, "The Munis extract files may not be current.")
                If response = MsgBoxResult.Yes Then

                Else
                    Exit Sub
                End If
            End If

            'make sure last char is backslash
            Dim path As String = Form1.exe_path
            ' Ensures a separator before the executable name; for example, "C:\APP" becomes
            ' "C:\APP\".
            If path.EndsWith("\") Then
                'already backslash term
            Else
                path = path & "\"
            End If

            ' Called before the batch is written and launched, so whatever it produces is in place
            ' before the update program starts.
            Form1.rtn.Put_Common_Block_File()
            If IO.File.Exists(UpdMunis_bat) Then
                IO.File.Delete(UpdMunis_bat)
            End If
            sw = New System.IO.StreamWriter(UpdMunis_bat)
            Dim update_path_file As String = path & Form1.rtn.munis_upd_exe
            ' "cd\" changes to the root of the current drive; the executable is then started by
            ' its full path, so it does not depend on that directory.
            sw.WriteLine("cd\")
            sw.WriteLine(update_path_file)
            sw.WriteLine("pause")
            sw.Close()
            ' Wait is False here, so Shell returns at once and Application.Exit ends this program
            ' while the batch keeps running in its own window.
            Shell(UpdMunis_bat, vbNormalFocus, False)
            Application.Exit()

            Me.Close()

        Catch ex As Exception
            MsgBox("Button_Update_Click rtn failed: " & ex.ToString)
        End Try

    End Sub

    Private Sub Button_To_Munis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_To_Munis.Click

        'Button to put CMPARCEL.DAT and RSPARCEL.DAT files onto the Munis server
        Try

            Validate_Startup()
            If go_to_exit = True Then
                Process_Quit()
                Exit Sub
            End If

            ' Dir with a bare name checks the current directory; both export files must be present
            ' before any script is written.
            If Len(Dir("CMPARCEL.DAT", FileAttribute.Normal)) = 0 Then
                MsgBox("The CMPARCEL.DAT commercial export file was not found")
                Exit Sub
            End If

            If Len(Dir("RSPARCEL.DAT", FileAttribute.Normal)) = 0 Then
                MsgBox("The RSPARCEL.DAT residential export file was not found")
                Exit Sub
            End If

            If MunisUnix = True Then
                If IO.File.Exists(ToMunis_ftp) Then
                    IO.File.Delete(ToMunis_ftp)
                End If
                sw = New System.IO.StreamWriter(ToMunis_ftp)
                sw.WriteLine("open " & MunisServer)
                sw.WriteLine(MunisUser)
                sw.WriteLine(MunisPassword)
                sw.WriteLine("cd " & MunisDir)
                sw.WriteLine("bin")
                sw.WriteLine("put CMPARCEL.DAT")
                sw.WriteLine("put RSPARCEL.DAT")
                sw.WriteLine("quit")
                sw.Close()
            End If

            If IO.File.Exists(ToMunis_bat) Then
                IO.File.Delete(ToMunis_bat)
            End If
            sw = New System.IO.StreamWriter(ToMunis_bat)
            sw.WriteLine("CLS")
            sw.WriteLine("REM Put files on Munis server")
            ' FTP mode runs the uploaded script, while the copy mode writes each file directly
            ' into MunisDir, which ends in a backslash.
            If MunisUnix = True Then
                sw.WriteLine("FTP " & MunisVerbose & "-s:" & ToMunis_ftp)
            Else
                sw.WriteLine("COPY CMPARCEL.DAT " & MunisDir & "CMPARCEL.DAT")
                sw.WriteLine("COPY RSPARCEL.DAT " & MunisDir & "RSPARCEL.DAT")
            End If
            sw.WriteLine("PAUSE")
            sw.Close()
            ' Waits for the batch to finish so the script is no longer in use when it is
            ' overwritten.
            Shell("ToMunis.bat", vbNormalFocus, True)

            'delete ToMunis.ftp because it contains a password
            If IO.File.Exists(ToMunis_ftp) Then
                IO.File.Delete(ToMunis_ftp)
            End If
            sw = New System.IO.StreamWriter(ToMunis_ftp)
            sw.WriteLine("")
            sw.Close()

            MsgBox("Transfer of files to Munis server complete")

        Catch ex As Exception
            MsgBox("Button_To_Munis_Click rtn failed: " & ex.ToString)
        End Try

    End Sub

    Sub Validate_Startup()
        Try
            'If the munis data exchange module is not installed on this computer, display message and exit
            If Len(Dir(Form1.exe_path & Form1.rtn.munis_upd_exe, FileAttribute.Normal)) = 0 Then
                MsgBox("Munis Data Exchange modules are not installed on this system")
                go_to_exit = True
                Exit Sub
            End If
            Dim SystemIni As String = Form1.rtn.system_ini
            Dim inidb As String = Form1.exe_path & SystemIni
            MunisServer = Form1.rtn.GetIniFileParm(inidb, "MUNIS", "SERVER_NAME")
            ' Comparing a String to Nothing with "=" is also True for an empty string, so a blank
            ' INI value is rejected in the same way as a missing one.
            If MunisServer = Nothing Then
                MsgBox("Munis server name not found in SYSTEM.INI file")
                go_to_exit = True
                Exit Sub
            End If
            ' UCase makes the match case-insensitive, so "Windows" or "windows" also selects copy
            ' mode.
            If UCase(MunisServer) = "WINDOWS" Then
                MunisUnix = False
            Else
                MunisUnix = True
            End If
            MunisUser = Form1.rtn.GetIniFileParm(inidb, "MUNIS", "USER")
            If MunisUser = Nothing Then
                MsgBox("Munis user name not found in SYSTEM.INI file")
                go_to_exit = True
                Exit Sub
            End If
            MunisDir = Form1.rtn.GetIniFileParm(inidb, "MUNIS", "TRANSFER_DIRECTORY")
            If MunisDir = Nothing Then
                MsgBox("Munis transfer directory name not found in SYSTEM.INI file")
                go_to_exit = True
                Exit Sub
            End If
            ' Only the copy mode needs the trailing backslash for path concatenation; for example,
            ' "D:\XFER" becomes "D:\XFER\". FTP mode uses the value in a "cd" command as it is.
            If MunisUnix = False And Not Microsoft.VisualBasic.Right(MunisDir, 1) = "\" Then
                MunisDir = MunisDir & "\"
            End If
            MunisVerbose = Form1.rtn.GetIniFileParm(inidb, "MUNIS", "VERBOSE")
            ' The Windows FTP -v switch suppresses server responses, so VERBOSE=YES passes no
            ' switch and any other value, including none, passes "-v ".
            If UCase(MunisVerbose) = "YES" Then
                MunisVerbose = ""
            Else
                MunisVerbose = "-v "
            End If
            MunisPassword = Form1.rtn.GetIniFileParm(inidb, "MUNIS", "PASSWORD")
            ' A password is needed only for FTP login; when none is configured the login dialog is
            ' shown modally, and MunisPassword is Public so it can be set from outside this class.
            If MunisUnix = True And Len(MunisPassword) = 0 Then
                LoginForm1.ShowDialog()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Sub Main(ByVal args() As String)
        ' OrElse short-circuits, so args(0) is read only when the array is not empty; one argument
        ' means download, two mean list (when the first is "/list") or upload of a local file to a
        ' URL.
        If args.Length = 0 OrElse args(0).Equals("/?") Then
            DisplayUsage()
        ElseIf args.Length = 1 Then
            ' Download a file
            Download(args(0))
        ElseIf args.Length = 2 Then
            ' Upload
            If args(0).Equals("/list") Then
                ' List the contents of a remote directory
                List(args(1))
            Else
                Upload(args(0), args(1))
            End If
        Else
            ' Three or more arguments reach this branch.
            Console.WriteLine("Unrecognized argument.")
        End If
    End Sub

    Private Sub DisplayUsage()
        Console.WriteLine("USAGE:")
        Console.WriteLine("    FtpSample [/? | <FTP download URL> | <local file>")
        Console.WriteLine("               <FTP upload URL> | /list <FTP list URL>]")
        Console.WriteLine()
        Console.WriteLine("where")
        Console.WriteLine("    FTP download URL   URL of a file to download from an FTP server.")
        Console.WriteLine("    FTP upload URL     Location on a FTP server to upload a file to.")
        Console.WriteLine("    FTP list URL       Location on a FTP server to list the contents of.")
        Console.WriteLine("    local file         A local file to upload to an FTP server.")
        Console.WriteLine()
        Console.WriteLine("    Options:")
        Console.WriteLine("        /?             Display this help message.")
        Console.WriteLine("        /list          Specifies the list command.")
        Console.WriteLine()
        Console.WriteLine("EXAMPLES:")
        Console.WriteLine("    Download a file    FtpSample ftp://myserver/download.txt")
        Console.WriteLine("    Upload a file      FtpSample upload.txt ftp://myserver/upload.txt")
    End Sub

    Private Sub Download(ByVal downloadUrl As String)
        Dim responseStream As IO.Stream = Nothing
        Dim writerStream As IO.FileStream = Nothing
        Dim readerStream As IO.StreamReader = Nothing
        Try
            ' For an ftp URL, Create returns an FtpWebRequest; no Method is set, so the default
            ' DownloadFile command is used.
            Dim request As FtpWebRequest = _
                    WebRequest.Create(downloadUrl)

            Dim response As FtpWebResponse = request.GetResponse
            responseStream = response.GetResponseStream

            ' Check if the URL appears to refer to a file or a directory
            Dim fileName As String = IO.Path.GetFileName( _
                                            request.RequestUri.AbsolutePath)

            ' GetFileName returns "" when the URL path ends in "/", for example "/pub/", so the
            ' response is printed as text instead of being saved.
            If fileName.Length = 0 Then
                ' The URL refers to a directory. List the contents.
                readerStream = New IO.StreamReader(responseStream)
                Console.WriteLine(readerStream.ReadToEnd)

            Else
                ' The URL refers to a file. Download the file.
                writerStream = IO.File.Create(fileName)
                ' A VB array bound of 1024 gives 1025 bytes.
                Dim buffer(1024) As Byte

                While True
                    ' Read returns 0 only at the end of the stream, and only the bytes actually
                    ' read are written, so a short final block is copied exactly.
                    Dim read = responseStream.Read(buffer, 0, buffer.Length)
                    If read = 0 Then Exit While
                    writerStream.Write(buffer, 0, read)
                End While
            End If

            Console.WriteLine("Download complete.")

        Catch ex As UriFormatException
            MsgBox("x1" & ex.Message)
        Catch ex As WebException
            MsgBox("x2" & ex.Message)
        Catch ex As IO.IOException
            MsgBox("x3" & ex.Message)
        Finally
            ' Closing the StreamReader also closes the response stream under it, so only one of
            ' the two is closed.
            If Not readerStream Is Nothing Then
                readerStream.Close()
            Else
                If Not responseStream Is Nothing Then
                    responseStream.Close()
                End If
            End If

            If Not writerStream Is Nothing Then
                writerStream.Close()
            End If

        End Try
    End Sub

    Private Sub Upload(ByVal fileName As String, ByVal uploadUrl As String)
        Dim requestStream As IO.Stream = Nothing
        Dim fileStream As IO.FileStream = Nothing
        Dim response As FtpWebResponse = Nothing

        Try
            ' Create the request and set parameters
            Dim request As FtpWebRequest = _
                        WebRequest.Create(uploadUrl)
            ' Switches the request to the STOR command; the file body is sent through the request
            ' stream below.
            request.Method = WebRequestMethods.Ftp.UploadFile
            ' Clearing Proxy makes the request connect straight to the FTP server instead of
            ' through any system-configured proxy.
            request.Proxy = Nothing

            ' Get the request stream, and write the bytes into 
            ' it using the write method
            requestStream = request.GetRequestStream()

            ' Open the selected file to read.
            fileStream = IO.File.Open(fileName, _
                                      IO.FileMode.Open)

            ' Read the file in buffer block-by-block, upload it to the stream
            Dim buffer(1024) As Byte
            Dim bytesRead As Int32
            While True
                ' Copies the file in blocks of up to 1025 bytes until Read returns 0 at end of
                ' file.
                bytesRead = fileStream.Read(buffer, 0, buffer.Length)

                If bytesRead = 0 Then
                    Exit While
                End If

                requestStream.Write(buffer, _
                                    0, _
                                    bytesRead)
            End While

            ' The request stream must be closed before getting the response.
            requestStream.Close()

            ' GetResponse finishes the upload, and a server-side failure is raised here as a
            ' WebException.
            response = request.GetResponse

            Console.WriteLine("Upload complete.")

        Catch ex As UriFormatException
            Console.WriteLine(ex.Message)
        Catch ex As IO.IOException
            Console.WriteLine(ex.Message)
        Catch ex As WebException
            Console.WriteLine(ex.Message)
        Finally
            ' Cleanup

            If Not response Is Nothing Then
                response.Close()
            End If

            If Not fileStream Is Nothing Then
                fileStream.Close()
            End If

            If Not requestStream Is Nothing Then
                requestStream.Close()
            End If
        End Try
    End Sub

    Private Sub List(ByVal listUrl As String)
        Dim readerStream As IO.StreamReader = Nothing
        Try
            Dim request As FtpWebRequest = _
            WebRequest.Create(listUrl)

            ' Set the method to the List command (method names are fields
            ' in the WebRequestMethods.Ftp class.
            request.Method = WebRequestMethods.Ftp.ListDirectoryDetails

            ' ListDirectoryDetails returns one text line per entry, which is read in full and
            ' printed as is.
            Dim response As FtpWebResponse = request.GetResponse

            ' Read the contents of the directory using a StreamReader
            ' and displaying it to the console.
            Dim responseStream As IO.Stream = response.GetResponseStream
            readerStream = New IO.StreamReader(responseStream)

            Console.WriteLine(readerStream.ReadToEnd)
            Console.WriteLine("List complete.")


        Catch ex As UriFormatException
            Console.WriteLine(ex.Message)
        Catch ex As WebException
            Console.WriteLine(ex.Message)
        Finally
            ' cleanup

            If Not readerStream Is Nothing Then
                readerStream.Close()
            End If
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' args(1) declares two elements, both Nothing, so args.Length is 2 when Main runs.
        Dim args(1) As String
        Main(args)

    End Sub

End Class
