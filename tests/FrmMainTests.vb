' Tests through the real frmMain: the form is shown, its buttons clicked, and the files it
' writes read back. Mono's Windows Forms is single-threaded, so the tests run one at a time.
' An error box waits for a click, so the test that reaches one closes it from a timer.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FrmMainTests
    ''' <summary>
    ''' Each test gets its own instance of this class, so each test writes its input and output
    ''' files to a fresh folder with a random name under the temp path.
    ''' </summary>
    Private ReadOnly msFolder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    ''' <summary>
    ''' DoEvents handles the messages queued by Show before the test reads any control, so the form
    ''' is in its shown state when the assertions run.
    ''' </summary>
    Private Shared Function ShowForm() As frmMain
        Dim form As New frmMain
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ' Writes each named input file and sets the dialog's file names as Select Files would.
    Private Sub SelectFiles(form As frmMain, asInput() As String, ParamArray asName() As String)
        ' Reads frmMain's private field mdlgFile by reflection, so a renamed field makes GetField
        ' return Nothing and this line throws.
        Dim dlgFile = GetType(frmMain).GetField("mdlgFile", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form)
        ' Each name becomes "<msFolder>\<name>.IIF", and every one of these files gets the same
        ' lines.
        Dim asFile = asName.Select(Function(sName) Path.Combine(msFolder, sName & ".IIF")).ToArray()
        For Each sFile In asFile
            File.WriteAllLines(sFile, asInput)
        Next
        ' Sets the private fileNames field of FileDialog so that the dialog reports these paths as
        ' chosen without ever being opened.
        GetType(FileDialog).GetField("fileNames", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(dlgFile, asFile)
    End Sub

    ' Selects one file, clicks Fix Files and returns the lines of the fixed file.
    Private Function FixFile(form As frmMain, sName As String, ParamArray asInput() As String) As String()
        SelectFiles(form, asInput, sName)
        form.btnFix.PerformClick()
        ' Earlier clicks on the same form leave their entries in lstFixed, so only the last entry
        ' is checked. In FixTimerFile, the second run on "week" must again end the list with
        ' "week_Fixed.IIF".
        Assert.Equal(sName & "_Fixed.IIF", form.lstFixed.Items(form.lstFixed.Items.Count - 1))
        Return File.ReadAllLines(Path.Combine(msFolder, sName & "_Fixed.IIF"))
    End Function

    ' The old output of the first file can't be deleted (a folder holds its name): Fix Files
    ' shows one error box, which is closed here, and goes on to fix the second file.
    Private Sub FixBlockedThenGoodFile(form As frmMain, ParamArray asInput() As String)
        ' A folder named like the first file's output stands where the old output would be
        ' deleted.
        Directory.CreateDirectory(Path.Combine(msFolder, "blocked_Fixed.IIF"))
        SelectFiles(form, asInput, "blocked", "good")
        ' The count is taken before the click so that Skip(iFixed) keeps only the entries this
        ' click adds.
        Dim iFixed As Integer = form.lstFixed.Items.Count
        Dim iBoxes As Integer = 0
        ' This is a Windows Forms timer, so its Tick runs on the UI thread. The modal box's own
        ' message loop keeps pumping, which lets the handler close the box while PerformClick is
        ' still blocked.
        Using tmrClose As New Timer With {.Interval = 100}
            AddHandler tmrClose.Tick, Sub()
                                          ' ToList copies the modal forms first, because closing a
                                          ' form changes OpenForms during the loop; the Modal
                                          ' filter leaves the main form open.
                                          For Each box In Application.OpenForms.OfType(Of Form).Where(Function(f) f.Modal).ToList()
                                              iBoxes += 1
                                              box.Close()
                                          Next
                                      End Sub
            tmrClose.Start()
            form.btnFix.PerformClick()
        End Using
        ' Exactly one box must appear: one for the blocked file and none for the good one.
        Assert.Equal(1, iBoxes)
        Assert.Equal({"good_Fixed.IIF"}, form.lstFixed.Items.Cast(Of String).Skip(iFixed))
    End Sub

    ''' <summary>
    ''' Joins the fields with tabs, so Row("A", "B") gives "A" &amp; vbTab &amp; "B". Passing an
    ''' array, as in Row(asItem), uses it as the whole ParamArray.
    ''' </summary>
    Private Shared Function Row(ParamArray asField() As String) As String
        Return String.Join(vbTab, asField)
    End Function

    <Fact>
    Public Sub StartChecksTheModeButtonAndEnablesPayroll()
        Using form = ShowForm()
            Assert.True(form.rbtnTimer.Checked)
            Assert.False(form.rbtnLists.Checked)
            Assert.True(form.chkPayroll.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub SwitchingTheFileTypeTogglesThePayrollBox()
        Using form = ShowForm()
            ' PerformClick on a radio button checks it, and Lists mode leaves the payroll box
            ' disabled.
            form.rbtnLists.PerformClick()
            Assert.True(form.rbtnLists.Checked)
            Assert.False(form.chkPayroll.Enabled)
            form.rbtnTimer.PerformClick()
            Assert.True(form.rbtnTimer.Checked)
            Assert.True(form.chkPayroll.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub FixTimerFile()
        ' These settings fill the PITEM field below: "Vacation" goes on the "Day pto" row in both
        ' runs, and "Hourly" goes on the other rows only once chkPayroll is checked.
        Global.WindowsApp1.My.MySettings.Default("PayrollItem") = "Hourly"
        Global.WindowsApp1.My.MySettings.Default("PTO_Item") = "Vacation"
        ' The third TIMEACT note runs over three lines; the expected output joins them with spaces
        ' into one row ending in "N", "1".
        Dim asInput() As String = {
            Row("!TIMERHDR", "VER", "REL", "COMPANYNAME", "IMPORTEDBEFORE", "FROMTIMER", "COMPANYCREATETIME"),
            Row("TIMERHDR", "8", "0", "Acme", "N", "Y", "1234567"),
            Row("!TIMEACT", "DATE", "JOB", "EMP", "ITEM", "PITEM", "DURATION", "PROJ", "NOTE", "XFERTOPAYROLL", "BILLINGSTATUS"),
            Row("TIMEACT", "12/01/26", "JobA", "Ann", "Consulting", "", "2:00", "", "Did work", "N", "1"),
            Row("TIMEACT", "12/02/26", "JobA", "Ann", "Day pto", "", "8:00", "", "Holiday", "N", "0"),
            Row("TIMEACT", "12/03/26", "JobB", "Bob", "Consulting", "", "1:00", "", "First line"),
            "second line",
            Row("third line", "1"),
            Row("!EMP", "NAME"),
            Row("EMP", "Ann"),
            Row("!CUST", "NAME"),
            Row("CUST", "Acme")}
        ' Every expected output starts with this fixed HDR pair, with TIME equal to the input's
        ' COMPANYCREATETIME, followed by the input's !TIMEACT line. The input's TIMERHDR, EMP and
        ' CUST lines are not kept.
        Dim asHeader() As String = {
            Row("!HDR", "PROD", "VER", "REL", "IIFVER", "DATE", "TIME", "ACCTNT", "ACCNTSPLITTIME"),
            Row("HDR", "QuickBooks Pro for Windows", "Version 6.0", "Release R6P", "1", Today.ToString("yyyy-MM-dd"), "1234567", "N", "0"),
            asInput(2)}

        Using form = ShowForm()
            Assert.Equal(asHeader.Concat({
                Row("TIMEACT", "12/01/26", "JobA", "Ann", "Consulting", "", "2:00", "", "Did work", "N", "1"),
                Row("TIMEACT", "12/02/26", "JobA", "Ann", "Day pto", "Vacation", "8:00", "", "Holiday", "N", "0"),
                Row("TIMEACT", "12/03/26", "JobB", "Bob", "Consulting", "", "1:00", "", "First line second line third line", "N", "1")}),
                FixFile(form, "week", asInput))

            ' Same name as the first run, so the form must replace the existing week_Fixed.IIF.
            form.chkPayroll.Checked = True
            Assert.Equal(asHeader.Concat({
                Row("TIMEACT", "12/01/26", "JobA", "Ann", "Consulting", "Hourly", "2:00", "", "Did work", "N", "1"),
                Row("TIMEACT", "12/02/26", "JobA", "Ann", "Day pto", "Vacation", "8:00", "", "Holiday", "N", "0"),
                Row("TIMEACT", "12/03/26", "JobB", "Bob", "Consulting", "Hourly", "1:00", "", "First line second line third line", "N", "1")}),
                FixFile(form, "week", asInput))
            FixBlockedThenGoodFile(form, asInput)
        End Using
    End Sub

    <Fact>
    Public Sub FixListFile()
        ' Field i of a long INVITEM or EMP row holds "vi"; EMP's field 1 is quoted and holds a tab.
        Dim asItem = Enumerable.Range(0, 30).Select(Function(i) "v" & i).ToArray()
        ' asItem holds "INVITEM", then "v1" through "v29": 30 fields in all.
        asItem(0) = "INVITEM"
        Dim asEmp = Enumerable.Range(0, 40).Select(Function(i) "v" & i).ToArray()
        asEmp(0) = "EMP"
        ' Joining with tabs puts a tab inside this quoted field; the output drops the quotes but
        ' keeps the tab.
        asEmp(1) = """Smith" & vbTab & "Ann"""

        Using form = ShowForm()
            form.rbtnLists.PerformClick()
            ' The expected output drops the old HDR, the CUSTNAMEDICT pair, the short INVITEM and
            ' EMP rows and the CUST row.
            Dim asOutput = FixFile(form, "lists",
                Row("!HDR", "PROD"), Row("HDR", "Old"), Row("!TIMERHDR", "VER"), Row("TIMERHDR", "8"),
                Row("!CUSTNAMEDICT", "INDEX"), Row("CUSTNAMEDICT", "0"),
                Row("!CLASS", "NAME", "REFNUM"), Row("CLASS", "Office", "7"),
                Row("!INVITEM", "NAME"), Row(asItem), Row("INVITEM", "Short"),
                Row("!EMP", "NAME"), Row(asEmp), Row("EMP", "Short"), Row("CUST", "Short"))

            ' For INVITEM the fields kept are v1 to v5, v7 to v10 and v14, then ten single spaces,
            ' then v26 to v29. For EMP they are v1 (unquoted), v2 to v4, v19 to v22, v38 and v39.
            Assert.Equal({
                Row("!TIMERHDR", "VER", "REL", "COMPANYNAME", "IMPORTEDBEFORE", "FROMTIMER", "COMPANYCREATETIME"),
                Row("TIMERHDR", "8", "0", "", "N", "N", "835645671"),
                Row("!HDR", "PROD", "VER", "REL", "IIFVER", "DATE", "TIME", "ACCTNT", "ACCNTSPLITTIME"),
                Row("HDR", "QuickBooks Pro for Windows", "Version 6.0", "Release R6P", "1", Today.ToString("yyyy-MM-dd"),
                    CStr((Today - New DateTime(1969, 12, 31, 20, 0, 0)).TotalSeconds), "N", "0"),
                Row("!CLASS", "NAME", "REFNUM"),
                Row("CLASS", "Office", "7"),
                Row("!INVITEM", "NAME", "REFNUM", "TIMESTAMP", "INVITEMTYPE", "DESC", "ACCNT", "ASSETACCNT", "COGSACCNT", "QNTY", "TAXABLE", "PAYMETH", "TAXVEND", "PREFVEND", "REORDERPOINT", "EXTRA", "CUSTFLD1", "CUSTFLD2", "CUSTFLD3", "CUSTFLD4", "CUSTFLD5", "DEP_TYPE", "ISPASSEDTHRU", "HIDDEN", "DELCOUNT"),
                Row("INVITEM", "v1", "v2", "v3", "v4", "v5", "v7", "v8", "v9", "v10", "v14", " ", " ", " ", " ", " ", " ", " ", " ", " ", " ", "v26", "v27", "v28", "v29"),
                Row("!EMP", "NAME", "REFNUM", "TIMESTAMP", "INIT", "FIRSTNAME", "MIDINIT", "LASTNAME", "SALUTATION", "HIDDEN", "DELCOUNT"),
                Row("EMP", "Smith" & vbTab & "Ann", "v2", "v3", "v4", "v19", "v20", "v21", "v22", "v38", "v39")},
                asOutput)
            ' The blocked-file path in Lists mode, with a single CLASS row as input.
            FixBlockedThenGoodFile(form, Row("CLASS", "Office", "7"))
        End Using
    End Sub
End Class
