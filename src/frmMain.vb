' Rewrites tab-separated IIF files chosen by the user into new copies beside them, in one of two
' modes picked by radio buttons. The select button fills the shared file dialog and lists the
' chosen names. The fix button then walks that dialog's full paths and sends each one to the timer
' converter or the list converter, listing each output that comes back. Both converters name the
' output as the input name plus an underscore and the suffix text box, delete any earlier copy,
' and return an empty string on failure after showing the error. Settings read into the fields
' when the form is built supply the payroll item, the PTO tag and item, and the starting mode.
Imports Microsoft.VisualBasic.FileIO
Public Class frmMain
    ''' <summary>
    ''' These are read once when the form is built, so settings changed later in the run are not
    ''' seen here.
    ''' </summary>
    Private msPayroll As String = My.Settings.PayrollItem
    Private msPTOTag As String = My.Settings.PTO_Tag
    Private msPTOItem As String = My.Settings.PTO_Item
    Private msMode As String = My.Settings.Mode
    ''' <summary>
    ''' btnSelect_Click fills this dialog, and btnFix_Click rereads its FileNames to get full paths,
    ''' because the list box keeps only the names.
    ''' </summary>
    Dim mdlgFile As New OpenFileDialog
    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        Dim sFile As String = Nothing

        ' A blank default folder falls back to the program's own folder, so the dialog has
        ' somewhere to open.
        If My.Settings.DefaultFolder = String.Empty Then
            My.Settings.DefaultFolder = System.Windows.Forms.Application.StartupPath
        End If

        mdlgFile.InitialDirectory = My.Settings.DefaultFolder
        mdlgFile.Filter = "QBTimer files|*.IIF"

        mdlgFile.Multiselect = True

        If mdlgFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            lstInput.Items.Clear()
            lstFixed.Items.Clear()
            ' The folder of the first selected file is saved as the starting folder for the next
            ' selection.
            My.Settings.DefaultFolder = IO.Path.GetDirectoryName(mdlgFile.FileName)
            My.Settings.Save()

            Try
                For Each sFile In mdlgFile.FileNames
                    ' Only the bare name is shown here; the full paths stay in the dialog for the
                    ' fix step.
                    sFile = System.IO.Path.GetFileName(sFile)
                    lstInput.Items.Add(sFile)
                Next
            Catch ex As Exception
                MessageBox.Show("Cannot open selected files")
            End Try
        End If
    End Sub

    Private Sub btnFix_Click(sender As Object, e As EventArgs) Handles btnFix.Click
        Dim sInputFile As String = Nothing
        Dim sOutputFile As String = Nothing

        ' Each file goes through the converter for the checked mode. An empty result means the
        ' converter failed or wrote nothing, and that file is left off the fixed list.
        For Each sInputFile In mdlgFile.FileNames
            If rbtnTimer.Checked Then
                sOutputFile = fnFixTimerFile(sInputFile)
            ElseIf rbtnLists.Checked Then
                sOutputFile = fnFixListFile(sInputFile)
            End If

            If sOutputFile <> String.Empty Then
                lstFixed.Items.Add(System.IO.Path.GetFileName(sOutputFile))
            End If
        Next

    End Sub

    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The mode text is compared without regard to case. Any value other than QBLIST starts in
        ' timer mode, where the payroll checkbox applies.
        If msMode.ToUpper = "QBLIST" Then
            rbtnLists.Checked = True
            chkPayroll.Enabled = False
        Else
            rbtnTimer.Checked = True
            chkPayroll.Enabled = True
        End If

        '-- Abort application if use Payroll Item is true but no Payroll Item is defined in the config file
        If msPayroll = "" And My.Settings.Use_Payroll_Item Then
            MsgBox("No Payroll Item is defined in the QBTimerFixer.exe.config file when the value to use a Payroll Item is set True.", vbOKOnly, "Invalid Configuration")
            Windows.Forms.Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' Only the timer converter reads the payroll checkbox, so it is greyed out in list mode.
    ''' </summary>
    Private Sub rbtnLists_Click(sender As Object, e As EventArgs) Handles rbtnLists.Click
        If rbtnLists.Checked Then
            chkPayroll.Enabled = False
        Else
            chkPayroll.Enabled = True
        End If
    End Sub

    Private Sub rbtnTimer_Click(sender As Object, e As EventArgs) Handles rbtnTimer.Click
        If rbtnTimer.Checked Then
            chkPayroll.Enabled = True
        Else
            chkPayroll.Enabled = False
        End If
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Converts a timer export line by line, rewriting header and time-activity records and
    ''' dropping list records. It returns the output path, or an empty string when nothing was
    ''' written or an error stopped it.
    ''' </summary>
    Private Function fnFixTimerFile(ByVal sFile As String) As String
        Dim asText() As String = Nothing
        Dim sNewLine As String = Nothing
        Dim sPayroll As String = String.Empty

        Dim asLine() As String = Nothing
        Dim iLine As Integer = 0

        ' For example, Data\week.IIF with the suffix fixed gives Data\week_fixed.IIF in the same
        ' folder.
        Dim sOutputFile As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(sFile), System.IO.Path.GetFileNameWithoutExtension(sFile)) & "_" & txtSuffix.Text & System.IO.Path.GetExtension(sFile)
        Dim swOutput As System.IO.StreamWriter = Nothing

        Try
            ' An error deleting the old output is shown by the handler below, and the other
            ' files are still fixed. A missing file is not an error.
            System.IO.File.Delete(sOutputFile)
            asText = System.IO.File.ReadAllLines(sFile)

            ' An empty input creates no output file and is not listed as fixed. The loop then runs
            ' zero times, so the Nothing writer is never used.
            If asText.Count > 0 Then swOutput = System.IO.File.CreateText(sOutputFile)

            Do While iLine < asText.Length
                ' This is a plain tab split with no quote handling, so fields keep any quotes they
                ' carry.
                asLine = asText(iLine).Split(vbTab)
                iLine = iLine + 1

                If asLine.Count = 0 Then
                    '-- skip empry line
                Else
                    ' The record type decides the rewrite. sNewLine is not reset between lines, so
                    ' a branch that sets nothing works on the previous line's text.
                    Select Case asLine(0)
                        Case "!TIMERHDR"
                            sNewLine = "!HDR" & vbTab & "PROD" & vbTab & "VER" & vbTab & "REL" & vbTab & "IIFVER" & vbTab & "DATE" & vbTab & "TIME" & vbTab & "ACCTNT" & vbTab & "ACCNTSPLITTIME"

                        Case "TIMERHDR"
                            ' The header is rebuilt from the stored product, version and release,
                            ' with today's date as yyyy-MM-dd and TIME copied from field 6 of the
                            ' timer header. A line with fewer than seven fields raises an index
                            ' error, and the whole file fails.
                            sNewLine = "HDR" & vbTab & My.Settings.QBProduct & vbTab & My.Settings.QBVersion & vbTab & My.Settings.QBRelease & vbTab & "1" _
                                    & vbTab & Today.ToString("yyyy-MM-dd") & vbTab & asLine(6) & vbTab & "N" & vbTab & "0"

                        Case "!TIMEACT"
                            sNewLine = "!TIMEACT" & vbTab & "DATE" & vbTab & "JOB" & vbTab & "EMP" & vbTab & "ITEM" & vbTab & "PITEM" _
                                      & vbTab & "DURATION" & vbTab & "PROJ" & vbTab & "NOTE" & vbTab & "XFERTOPAYROLL" & vbTab & "BILLINGSTATUS"

                        Case "TIMEACT"
                            ' Field 4 is the ITEM column. If it contains the PTO tag, ignoring
                            ' case, the PTO item fills PITEM. Otherwise the payroll item fills it
                            ' when the checkbox is ticked, and it is left blank when it is not.
                            If InStr(asLine(4), msPTOTag, vbTextCompare) = 0 Then
                                If chkPayroll.Checked = True Then
                                    sPayroll = msPayroll
                                Else
                                    sPayroll = String.Empty
                                End If
                            Else
                                sPayroll = msPTOItem
                            End If

                            ' Input field 5 is replaced by the chosen payroll value. Any field
                            ' count other than 11 or 9 aborts the whole file and reports a 1-based
                            ' line number, because iLine has already been advanced.
                            Select Case asLine.Count
                                Case 11
                                    sNewLine = "TIMEACT" & vbTab & asLine(1) & vbTab & asLine(2) & vbTab & asLine(3) & vbTab & asLine(4) & vbTab & sPayroll & vbTab & asLine(6) & vbTab & asLine(7) & vbTab & asLine(8) & vbTab & asLine(9) & vbTab & asLine(10)
                                Case 9
                                    sNewLine = "TIMEACT" & vbTab & asLine(1) & vbTab & asLine(2) & vbTab & asLine(3) & vbTab & asLine(4) & vbTab & sPayroll & vbTab & asLine(6) & vbTab & asLine(7) & vbTab & asLine(8)
                                    Continue Do
                                Case Else
                                    Throw New System.Exception("Invalid TIMEACT line # " & iLine)
                            End Select

                        ' These list and transaction records are dropped from the output.
                        Case "!CUST", "CUST", "!EMP", "EMP", "!CLASS", "!INVITEM", "CLASS", "INVITEM", "!VEND", "VEND", "!BUD", "BUD",
                           "!CTYPE", "CTYPE", "!ENDTRANS", "ENDTRANS", "!TERMS", "TERMS", "!TRNS", "TRNS", "!TODO", "TODO", "!VTYPE", "VTYPE"
                            Continue Do

                        Case Else
                            ' Other records are joined onto the text left from the previous line,
                            ' after a space. For example, a two-field line X, Y that follows a
                            ' written line L writes L, a space, X, a tab, N, a tab and Y. A
                            ' one-field line extends the text without writing it, and lines of
                            ' four or more fields add N and 0.
                            sNewLine = sNewLine & Space(1) & asLine(0)
                            Select Case asLine.Count
                                Case 1
                                    Continue Do
                                Case 2
                                    sNewLine = sNewLine & vbTab & "N" & vbTab & asLine(1)
                                Case 3
                                    sNewLine = sNewLine & vbTab & asLine(1) & vbTab & asLine(2)
                                Case Else
                                    sNewLine = sNewLine & vbTab & "N" & vbTab & "0"
                            End Select
                    End Select
                    If sNewLine <> String.Empty Then swOutput.WriteLine(sNewLine)
                End If
            Loop
            ' An empty input never got a writer, so it reports no output.
            fnFixTimerFile = If(swOutput Is Nothing, String.Empty, sOutputFile)
        Catch ex As Exception
            fnFixTimerFile = String.Empty
            MessageBox.Show("Error converting file " & sFile & vbCrLf & vbCrLf & ex.Message)
        Finally
            ' This runs on both success and failure, so a partly written output is still flushed
            ' and closed.
            If swOutput IsNot Nothing Then
                swOutput.Flush()
                swOutput.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' Converts a list export with a quote-aware tab parser and writes fixed header lines first. It
    ''' then keeps only class, item, customer and employee records, reshaped into new column
    ''' layouts.
    ''' </summary>
    Private Function fnFixListFile(ByVal sFile As String) As String
        Dim sNewLine As String = Nothing
        Dim sLine As String = Nothing
        Dim asLine() As String = Nothing

        Dim sOutputFile As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(sFile), System.IO.Path.GetFileNameWithoutExtension(sFile)) & "_" & txtSuffix.Text & System.IO.Path.GetExtension(sFile)
        Dim swOutput As System.IO.StreamWriter = Nothing
        Dim parser As TextFieldParser = Nothing

        ' A blank company ID gets a built-in default for the TIMERHDR line; the value is set in
        ' memory and not saved here.
        If My.Settings.QBCompanyID = "" Then My.Settings.QBCompanyID = "835645671"

        Try
            System.IO.File.Delete(sOutputFile)
            parser = New TextFieldParser(sFile)

            If parser Is Nothing Then
                Return String.Empty
            End If

            parser.SetDelimiters(vbTab)
            ' Quoted fields may contain tabs. The parser strips the quotes, so rejoined fields
            ' come out unquoted.
            parser.HasFieldsEnclosedInQuotes = True

            swOutput = System.IO.File.CreateText(sOutputFile)

            ' The output begins with these four fixed header lines regardless of the input, and
            ' the input's own header lines are dropped below.
            sNewLine = "!TIMERHDR" & vbTab & "VER" & vbTab & "REL" & vbTab & "COMPANYNAME" & vbTab & "IMPORTEDBEFORE" & vbTab & "FROMTIMER" & vbTab & "COMPANYCREATETIME"
            swOutput.WriteLine(sNewLine)
            sNewLine = "TIMERHDR" & vbTab & "8" & vbTab & "0" & vbTab & My.Settings.QBCompany & vbTab & "N" & vbTab & "N" & vbTab & My.Settings.QBCompanyID
            swOutput.WriteLine(sNewLine)
            sNewLine = "!HDR" & vbTab & "PROD" & vbTab & "VER" & vbTab & "REL" & vbTab & "IIFVER" & vbTab & "DATE" & vbTab & "TIME" & vbTab & "ACCTNT" & vbTab & "ACCNTSPLITTIME"
            swOutput.WriteLine(sNewLine)
            ' DATE gets today's date. TIME gets the whole seconds from the fixed time to midnight
            ' today.
            sNewLine = "HDR" & vbTab & "QuickBooks Pro for Windows" & vbTab & "Version 6.0" & vbTab & "Release R6P" & vbTab & "1" _
                    & vbTab & Today.ToString("yyyy-MM-dd") & vbTab & DateDiff(DateInterval.Second, Convert.ToDateTime("1969-12-31 20:00:00"), Today).ToString & vbTab & "N" & vbTab & "0"
            swOutput.WriteLine(sNewLine)

            While parser.EndOfData = False
                asLine = parser.ReadFields

                If asLine.Count = 0 Then Continue While
                sNewLine = Nothing
                ' Records with an empty case, and records that match no case, leave sNewLine as
                ' Nothing. VB compares Nothing as equal to an empty string, so those records are
                ' not written. Only CLASS, INVITEM, CUST and EMP records reach the output.
                Select Case asLine(0)
                    Case "!HDR"
                    Case "HDR"
                    Case "!TIMERHDR"
                    Case "TIMERHDR"
                    Case "!CUSTNAMEDICT"
                    Case "CUSTNAMEDICT"
                    Case "!CUSTITEMDICT"
                    Case "CUSTITEMDICT"
                    Case "!ENDCUSTNAMEDICT"
                    Case "ENDCUSTNAMEDICT"
                    Case "!ENDGRP"
                    Case "ENDGRP"
                    Case "!CLASS", "CLASS"
                        ' Class records pass through unchanged apart from losing their quotes.
                        For Each sLine In asLine
                            If Not (sNewLine Is Nothing) Then
                                sNewLine = sNewLine & vbTab & sLine
                            Else
                                sNewLine = sLine
                            End If
                        Next
                    Case "!INVITEM"
                        sNewLine = "!INVITEM" & vbTab & "NAME" & vbTab & "REFNUM" & vbTab & "TIMESTAMP" & vbTab & "INVITEMTYPE" & vbTab & "DESC" & vbTab & "ACCNT" & vbTab & "ASSETACCNT" & vbTab & "COGSACCNT" & vbTab & "QNTY" & vbTab & "TAXABLE" & vbTab & "PAYMETH" & vbTab & "TAXVEND" & vbTab & "PREFVEND" & vbTab & "REORDERPOINT" & vbTab & "EXTRA" & vbTab & "CUSTFLD1" & vbTab & "CUSTFLD2" & vbTab & "CUSTFLD3" & vbTab & "CUSTFLD4" & vbTab & "CUSTFLD5" & vbTab & "DEP_TYPE" & vbTab & "ISPASSEDTHRU" & vbTab & "HIDDEN" & vbTab & "DELCOUNT"
                    Case "INVITEM"
                        ' Item lines with fewer than 30 fields are dropped without notice. The 24
                        ' output columns line up with the header above: fields 1-5, 7-10 and 14,
                        ' then ten single-space placeholders for PAYMETH through CUSTFLD5, then
                        ' fields 26-29.
                        If asLine.Length >= 30 Then
                            sNewLine = "INVITEM" & vbTab & asLine(1) & vbTab & asLine(2) & vbTab & asLine(3) & vbTab & asLine(4) & vbTab & asLine(5) & vbTab & asLine(7) & vbTab & asLine(8) & vbTab & asLine(9) & vbTab & asLine(10) _
                                    & vbTab & asLine(14) & vbTab & Space(1) & vbTab & Space(1) & vbTab & Space(1) & vbTab & Space(1) & vbTab & Space(1) & vbTab & Space(1) & vbTab & Space(1) & vbTab & Space(1) & vbTab & Space(1) & vbTab & Space(1) & vbTab & asLine(26) & vbTab & asLine(27) & vbTab & asLine(28) & vbTab & asLine(29)
                        End If
                    ' The header's own column names are copied, keeping fields 1-57 except 18, 24,
                    ' 29 and 35-49, which leaves 39 columns. There is no length check here, so a
                    ' !CUST line with fewer than 58 fields raises an index error and the whole
                    ' file is reported as failed.
                    Case "!CUST"
                        '                         1        2      3         4         5       6        7      8       9      10      11       12      13       14       15        16       17        18         19      20
                        sNewLine = "!CUST" & vbTab & asLine(1) & vbTab & asLine(2) & vbTab & asLine(3) & vbTab & asLine(4) & vbTab & asLine(5) & vbTab & asLine(6) & vbTab & asLine(7) & vbTab & asLine(8) & vbTab & asLine(9) & vbTab & asLine(10) & vbTab & asLine(11) & vbTab & asLine(12) & vbTab & asLine(13) & vbTab & asLine(14) & vbTab & asLine(15) & vbTab & asLine(16) & vbTab & asLine(17) & vbTab & asLine(19) & vbTab & asLine(20) _
                                 & vbTab & asLine(21) & vbTab & asLine(22) & vbTab & asLine(23) & vbTab & asLine(25) & vbTab & asLine(26) & vbTab & asLine(27) & vbTab & asLine(28) & vbTab & asLine(30) & vbTab & asLine(31) & vbTab & asLine(32) & vbTab & asLine(33) & vbTab & asLine(34) & vbTab & asLine(50) & vbTab & asLine(51) & vbTab & asLine(52) & vbTab & asLine(53) & vbTab & asLine(54) & vbTab & asLine(55) & vbTab & asLine(56) & vbTab & asLine(57)
                    ' Data rows pick the same fields as the header. Rows with fewer than 58 fields
                    ' are dropped without notice.
                    Case "CUST"
                        '                     1        2      3         4         5       6        7      8       9      10      11       12      13       14       15        16       17        18         19      20
                        If asLine.Length >= 58 Then
                            sNewLine = "CUST" & vbTab & asLine(1) & vbTab & asLine(2) & vbTab & asLine(3) & vbTab & asLine(4) & vbTab & asLine(5) & vbTab & asLine(6) & vbTab & asLine(7) & vbTab & asLine(8) & vbTab & asLine(9) & vbTab & asLine(10) & vbTab & asLine(11) & vbTab & asLine(12) & vbTab & asLine(13) & vbTab & asLine(14) & vbTab & asLine(15) & vbTab & asLine(16) & vbTab & asLine(17) & vbTab & asLine(19) & vbTab & asLine(20) _
                                     & vbTab & asLine(21) & vbTab & asLine(22) & vbTab & asLine(23) & vbTab & asLine(25) & vbTab & asLine(26) & vbTab & asLine(27) & vbTab & asLine(28) & vbTab & asLine(30) & vbTab & asLine(31) & vbTab & asLine(32) & vbTab & asLine(33) & vbTab & asLine(34) & vbTab & asLine(50) & vbTab & asLine(51) & vbTab & asLine(52) & vbTab & asLine(53) & vbTab & asLine(54) & vbTab & asLine(55) & vbTab & asLine(56) & vbTab & asLine(57)
                        End If
                    Case "!EMP"
                        sNewLine = "!EMP" & vbTab & "NAME" & vbTab & "REFNUM" & vbTab & "TIMESTAMP" & vbTab & "INIT" & vbTab & "FIRSTNAME" & vbTab & "MIDINIT" & vbTab & "LASTNAME" & vbTab & "SALUTATION" & vbTab & "HIDDEN" & vbTab & "DELCOUNT"
                    Case "EMP"
                        ' EMP rows need at least 40 fields. The ten kept fields, 1-4, 19-22, 38
                        ' and 39, line up with the ten names in the !EMP header.
                        If asLine.Length >= 40 Then
                            sNewLine = "EMP" & vbTab & asLine(1) & vbTab & asLine(2) & vbTab & asLine(3) & vbTab & asLine(4) & vbTab & asLine(19) & vbTab & asLine(20) & vbTab & asLine(21) & vbTab & asLine(22) & vbTab & asLine(38) & vbTab & asLine(39)

                        End If
                    Case Else
                End Select
                If sNewLine <> String.Empty Then swOutput.WriteLine(sNewLine)
            End While
            ' Success returns the path even when only the four header lines were written.
            fnFixListFile = sOutputFile
        Catch ex As Exception
            fnFixListFile = String.Empty
            MessageBox.Show("Error converting file " & sFile & vbCrLf & vbCrLf & ex.Message)
        Finally
            If swOutput IsNot Nothing Then
                swOutput.Flush()
                swOutput.Close()
            End If
            ' The parser is closed after the writer, on both the success and the error path.
            If parser IsNot Nothing Then parser.Close()
        End Try
    End Function
End Class
