' Drives Form1 as a user would: fills its fields, clicks its buttons and answers each window that opens.
' Every test works in a folder of its own, and gives reports by paths relative to it, in upper case.
' The data source PROVA comes from stubs/odbc.ini, named by ODBCINI (README's test command).
Imports System.Reflection
Imports System.Xml.Linq

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test gets a fresh instance, so the constructor and Dispose wrap every test with its own
''' folder and form; the assembly attribute above runs tests one at a time because each one changes
''' the process-wide current directory.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' A random name under the temporary folder; the constructor makes it current, so every
    ''' relative report path a test writes or types resolves inside it.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly form As New Form1

    ''' <summary>
    ''' Two tables in the main report and one in a subreport, all on VECCHIO, so a check can tell
    ''' whether subreport tables were rewritten too; no table has a Password attribute.
    ''' </summary>
    Private Shared ReadOnly Report As XElement =
        <Report>
            <Table Name="CLIENTI" ServerName="VECCHIO" DatabaseName="GEST" UserID="u1"/>
            <Table Name="ORDINI" ServerName="VECCHIO" DatabaseName="GEST" UserID="u1"/>
            <Subreport>
                <Table Name="RIGHE" ServerName="VECCHIO" DatabaseName="GEST" UserID="u1"/>
            </Subreport>
        </Report>

    ''' <summary>
    ''' The reply for the confirmation question; setting DialogResult on a modal form closes it.
    ''' </summary>
    Private Shared ReadOnly Yes As Action(Of Form) = Sub(f) f.DialogResult = DialogResult.Yes

    ''' <summary>
    ''' The folder must exist before it becomes current. The form is shown so Click's timer sees it
    ''' among the open forms and skips it, and every test starts with the same user and password,
    ''' which AssertPointedAtProva expects as UserID.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(folder)
        Environment.CurrentDirectory = folder
        form.Show()
        Field("edUser").Text = "tester"
        Field("edPwd").Text = "segreta"
    End Sub

    ''' <summary>
    ''' The test leaves the folder before deleting it, and clears attributes first so a read-only
    ''' file such as RO.RPT does not stop Directory.Delete.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        Environment.CurrentDirectory = Path.GetTempPath()
        For Each f As String In Directory.GetFiles(folder, "*", SearchOption.AllDirectories)
            File.SetAttributes(f, FileAttributes.Normal)
        Next
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' Looks a control up by Name among the form's top-level controls only.
    ''' </summary>
    Private Function Field(ByVal name As String) As Control
        Return form.Controls(name)
    End Function

    ''' <summary>
    ''' XElement.Save does not create folders, so the parent is made first: "REP/A.RPT" creates the
    ''' REP folder in the test's folder.
    ''' </summary>
    Private Shared Sub Write(ByVal path As String)
        Directory.CreateDirectory(IO.Path.GetDirectoryName(IO.Path.GetFullPath(path)))
        Report.Save(path)
    End Sub

    ' Clicks the named button, answering the windows that open meanwhile, in turn, with the replies
    ' given (with OK once they run out); returns the texts of the message boxes shown.
    Private Function Click(ByVal name As String, ByVal ParamArray replies() As Action(Of Form)) As List(Of String)
        ' PerformClick blocks while each modal window runs its own message loop; the Timer ticks
        ' on that loop, so every 100 ms the handler finds forms opened since the last tick.
        Dim shown As New List(Of String)
        Dim answered As New List(Of Form)
        Dim pending As New Queue(Of Action(Of Form))(replies)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    ' A form already answered may still be listed while it closes; answering it
                    ' again would use up a reply meant for the next window.
                    If f Is form OrElse answered.Contains(f) Then Continue For
                    answered.Add(f)
                    ' Only forms with a private msgbox_text field are recorded as message boxes;
                    ' other dialogs, such as file pickers, are answered but add no text.
                    Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    If text IsNot Nothing Then shown.Add(CStr(text.GetValue(f)))
                    If pending.Count > 0 Then pending.Dequeue()(f) Else f.DialogResult = DialogResult.OK
                Next
            End Sub
        timer.Start()
        Try
            CType(Field(name), Button).PerformClick()
        Finally
            ' Disposed in Finally so that a click that throws does not leave the timer answering
            ' windows in later tests.
            timer.Dispose()
        End Try
        Return shown
    End Function

    Private Shared Sub AssertPointedAtProva(ByVal path As String)
        ' Descendants also reaches the subreport's table, in document order, so the names come out
        ' as CLIENTI, ORDINI, RIGHE.
        Dim tables As List(Of XElement) = XElement.Load(path).Descendants("Table").ToList()
        Assert.Equal({"CLIENTI", "ORDINI", "RIGHE"}, tables.Select(Function(t) t.@Name))
        For Each t As XElement In tables
            ' The database name must be empty, and t.@Password gives Nothing because the attribute
            ' must stay absent.
            Assert.Equal({"PROVA", "", "tester", Nothing}, {t.@ServerName, t.@DatabaseName, t.@UserID, t.@Password})
        Next
    End Sub

    Private Shared Sub AssertUntouched(ByVal path As String)
        ' Compares the whole tree, attributes included, with the report Write saved.
        Assert.True(XNode.DeepEquals(Report, XElement.Load(path)), path & " was changed")
    End Sub

    <Fact>
    Public Sub WindowOpensWithTitleDescriptionAndIcon()
        Assert.Equal("BusRptReplaceODBC", form.Text)
        Dim label As String = Field("Label1").Text
        Assert.StartsWith("Per il report scelto (.RPT)", label)
        ' The description must run to between 2 and 6 lines when split on line feeds.
        Assert.InRange(label.Split(ChrW(10)).Length, 2, 6)
        Assert.Equal(New Drawing.Size(16, 16), form.Icon.Size)
    End Sub

    <Fact>
    Public Sub ModeEnablesOnlyItsOwnFields()
        CType(Field("opDir"), RadioButton).Checked = True
        Assert.Equal({True, True, False, False}, {Field("edDir").Enabled, Field("cmdDir").Enabled, Field("edFile").Enabled, Field("cmdFile").Enabled})
        CType(Field("opFile"), RadioButton).Checked = True
        Assert.Equal({False, False, True, True}, {Field("edDir").Enabled, Field("cmdDir").Enabled, Field("edFile").Enabled, Field("cmdFile").Enabled})
    End Sub

    <Fact>
    Public Sub ElaboraPointsEveryTableOfOneReportAtTheDataSource()
        Write("REP/A.RPT")
        ' Written in upper case but typed in lower case: the test expects the form to reach
        ' REP/A.RPT from rep/a.rpt.
        Field("edFile").Text = "rep/a.rpt"
        Dim shown As List(Of String) = Click("cmdElabora", Yes)
        ' The first box is the confirmation, answered Yes; after it only the completion message
        ' may appear.
        Assert.StartsWith("Procedere con l'elaborazione?", shown(0))
        Assert.Equal({"Elaborazione completata"}, shown.Skip(1))
        AssertPointedAtProva("REP/A.RPT")
    End Sub

    <Fact>
    Public Sub ElaboraDoesReportsJoinedWithPlus()
        Write("A.RPT")
        Write("B.RPT")
        Field("edFile").Text = "A.RPT+B.RPT"
        Click("cmdElabora", Yes)
        AssertPointedAtProva("A.RPT")
        AssertPointedAtProva("B.RPT")
    End Sub

    <Fact>
    Public Sub ElaboraDoesEveryReportOfTheFolder()
        ' Directory.GetFiles(dir, "*.rpt") is case-sensitive here.
        Write("CARTELLA/A.rpt")
        Write("CARTELLA/B.rpt")
        CType(Field("opDir"), RadioButton).Checked = True
        Field("edDir").Text = "cartella"
        Click("cmdElabora", Yes)
        AssertPointedAtProva("CARTELLA/A.rpt")
        AssertPointedAtProva("CARTELLA/B.rpt")
    End Sub

    <Fact>
    Public Sub FileButtonPicksAReport()
        Write("REP/A.RPT")
        Dim chosen As String = Path.GetFullPath("REP/A.RPT")
        ' Mono's file dialog opens in the folder it last closed in, and fails on a typed path where that
        ' folder is gone: it is left in the temporary folder, which stays, not in this test's own.
        Environment.CurrentDirectory = Path.GetTempPath()
        Click("cmdFile",
              Sub(f)
                  ' The editable combo box is the file name field; the full path is typed into it
                  ' and Open is pressed.
                  f.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = chosen
                  f.Controls.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
              End Sub)
        Assert.Equal(chosen, Field("edFile").Text)
    End Sub

    <Fact>
    Public Sub FolderButtonPicksAFolder()
        ' Made with an absolute path because the reply walks the tree one path segment at a time
        ' from the file system's root.
        Dim chosen As String = Directory.CreateDirectory(Path.Combine(folder, "CARTELLA")).FullName
        CType(Field("opDir"), RadioButton).Checked = True
        Click("cmdDir",
              Sub(f)
                  ' The tree starts at the desktop; the file system's root is the first node under My Computer.
                  Dim tree As TreeView = f.Controls.OfType(Of TreeView).Single()
                  Dim node As TreeNode = tree.Nodes(0)
                  node.Expand()
                  node = node.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "My Computer")
                  node.Expand()
                  node = node.Nodes(0)
                  ' For /tmp/x/CARTELLA the segments are tmp, x, CARTELLA; each node is expanded
                  ' before its children are searched by text.
                  For Each part As String In chosen.Trim("/"c).Split("/"c)
                      node.Expand()
                      node = node.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = part)
                  Next
                  tree.SelectedNode = node
                  f.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
              End Sub)
        Assert.Equal(chosen, Field("edDir").Text)
    End Sub

    <Fact>
    Public Sub RefusalsChangeNothing()
        Write("A.RPT")
        Field("edFile").Text = "A.TXT"
        Assert.Equal({"Selezionare il file .RPT da elaborare"}, Click("cmdElabora"))
        Field("edFile").Text = "A.RPT"
        Field("edOdbc").Text = " "
        Assert.Equal({"Indicare il nome della sorgente dati ODBC di tipo SQL Server"}, Click("cmdElabora"))
        Field("edOdbc").Text = "PROVA"
        ' Answering No to the confirmation leaves it as the only message shown, and nothing is
        ' processed.
        Assert.Single(Click("cmdElabora", Sub(f) f.DialogResult = DialogResult.No))
        CType(Field("opDir"), RadioButton).Checked = True
        Field("edDir").Text = ""
        Assert.Equal({"Selezionare la directory da elaborare"}, Click("cmdElabora"))
        AssertUntouched("A.RPT")
    End Sub

    <Fact>
    Public Sub ReadOnlyFileAndNonReportAreSkippedAndTheNextIsDone()
        Write("RO.RPT")
        ' shown(0) is the confirmation, so the skip message for this file is shown(1).
        File.SetAttributes("RO.RPT", FileAttributes.ReadOnly)
        File.WriteAllText("BAD.RPT", "non un report")
        Write("A.RPT")
        Field("edFile").Text = "RO.RPT+BAD.RPT+A.RPT"
        Dim shown As List(Of String) = Click("cmdElabora", Yes)
        Assert.Equal("Il file 'RO.RPT' è in sola lettura. Verrà scartato.", shown(1))
        ' BAD.RPT is not XML, so loading it throws an XmlException, whose text begins with the
        ' type name; A.RPT is still processed after it.
        Assert.StartsWith("System.Xml.XmlException", shown(2))
        Assert.Equal("Elaborazione completata", shown(3))
        AssertUntouched("RO.RPT")
        Assert.Equal("non un report", File.ReadAllText("BAD.RPT"))
        AssertPointedAtProva("A.RPT")
    End Sub

    <Fact>
    Public Sub UnknownDataSourceFailsVerificationAndLeavesTheFile()
        Write("A.RPT")
        Field("edFile").Text = "A.RPT"
        ' ASSENTE is not defined as a data source, so opening the ODBC connection fails during
        ' verification and the report is not saved.
        Field("edOdbc").Text = "ASSENTE"
        Dim shown As List(Of String) = Click("cmdElabora", Yes)
        Assert.Contains("'Verifica database'", shown(1))
        Assert.Contains("Data source name not found", shown(1))
        AssertUntouched("A.RPT")
    End Sub
End Class
