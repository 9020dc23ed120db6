Imports System.Windows.Forms
Imports Xunit

' Each test runs one job through Form1 as the program shows it, on the shipped drug_data that the
' build copies beside the test assembly.
Public Class Form1Tests

    ''' <summary>
    ''' Moves the current directory to the test assembly's folder before making the form, so
    ''' relative paths point at the data files copied there. Show raises Load, so the data is in
    ''' place before any search.
    ''' </summary>
    Private Shared Function ShownForm1() As Form1
        IO.Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        Dim form As New Form1
        form.Show()
        Return form
    End Function

    ''' <summary>
    ''' PerformClick runs Button1's handler synchronously. The result is copied into an array, so a
    ''' later search cannot change what this call returned.
    ''' </summary>
    Private Shared Function Search(ByVal form As Form1, ByVal text As String) As ListViewItem()
        form.TextBox1.Text = text
        form.Button1.PerformClick()
        Return form.ListView1.Items.Cast(Of ListViewItem)().ToArray()
    End Function

    <Fact>
    Public Sub LoadReadsEveryWorkbookButNotTheHeaderOrEmptyRows()
        Using form As Form1 = ShownForm1()
            ' 1.xls lists 2.5mg1錠 twice with two codes: it comes back once.
            Assert.Equal({"2.5mg1錠", "5mg1錠"}, Search(form, "アムロジピン").Select(Function(item) item.SubItems(2).Text).OrderBy(Function(text) text))
            Assert.Contains(Search(form, "ロキソプロフェン"), Function(item) item.SubItems(2).Text = "100mg10cm×14cm1枚")
            ' data.xls writes its codes in full-width characters.
            Assert.Contains(Search(form, "ピタバスタチン"), Function(item) item.SubItems(0).Text = "2189016F1015")
            ' The header text is itself a search term here, so an empty result shows the header
            ' row was not loaded as data.
            Assert.Empty(Search(form, "成分名"))
            ' ds is private, so reflection reads it. A blank row would leave F3 null in table y2,
            ' so no null F3 means no blank rows were kept.
            Dim y2 As DataTable = CType(GetType(Form1).GetField("ds", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form), DataSet).Tables("y2")
            Assert.Empty(y2.Select("F3 Is Null"))
        End Using
    End Sub

    <Fact>
    Public Sub SearchListsMatchingNamesSortedByName()
        Using form As Form1 = ShownForm1()
            Dim items As ListViewItem() = Search(form, "スタチン")
            ' Names come back in name order, and the code and size columns are checked in the same
            ' positions to show each row keeps its own values.
            Assert.Equal({"アトルバスタチンカルシウム水和物", "ピタバスタチンカルシウム", "ロスバスタチンカルシウム"}, items.Select(Function(item) item.SubItems(1).Text))
            Assert.Equal({"2189015F2017", "2189016F1015", "2189017F1010"}, items.Select(Function(item) item.SubItems(0).Text))
            Assert.Equal({"10mg1錠", "1mg1錠", "2.5mg1錠"}, items.Select(Function(item) item.SubItems(2).Text))

            ' An empty box leaves the list as it was.
            Assert.Equal(3, Search(form, "").Length)
            ' An apostrophe is searched for as text.
            Assert.Empty(Search(form, "ア'"))
        End Using
    End Sub

    <Fact>
    Public Sub ChosenNameListsItsDrugsCheapestFirst()
        Using form As Form1 = ShownForm1()
            ' With no row chosen, Button2 changes nothing.
            form.Button2.PerformClick()
            ' Neither ListView2 nor Label1 is touched without a selection.
            Assert.Empty(form.ListView2.Items)
            Assert.Equal("", form.Label1.Text)

            ' Selecting the item directly stands in for a user's click before Button2 runs.
            Search(form, "アムロジピン").First(Function(item) item.SubItems(2).Text = "2.5mg1錠").Selected = True
            form.Button2.PerformClick()
            Dim items As ListViewItem() = form.ListView2.Items.Cast(Of ListViewItem)().ToArray()
            ' 9.8 before 10.1 before 101.5: by number, not as text.
            Assert.Equal({"9.8", "10.1", "101.5"}, items.Select(Function(item) item.SubItems(2).Text))
            Assert.Equal({"2171022F1023", "2171022F1015", "2171022F1031"}, items.Select(Function(item) item.SubItems(3).Text))
            ' The count in the label matches the three rows listed above.
            Assert.Equal("【一般名：アムロジピンベシル酸塩　規格：2.5mg1錠】　な医薬品　3件", form.Label1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub HelpButtonOpensTheHelpPageInTheBrowser()
        ' A recording IExplore.exe, first on PATH, writes the argument it gets.
        Dim browser As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(browser)
        ' The script saves its first argument to a file named after itself plus .arg. chmod makes
        ' it executable, and prepending its folder to PATH makes it the IExplore.exe that gets
        ' found first.
        IO.File.WriteAllText(IO.Path.Combine(browser, "IExplore.exe"), "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > ""$0.arg""" & vbLf)
        Process.Start("chmod", "+x " & IO.Path.Combine(browser, "IExplore.exe")).WaitForExit()
        Dim path As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", browser & IO.Path.PathSeparator & path)
        Try
            Using form As Form1 = ShownForm1()
                form.Button3.PerformClick()
            End Using
            Dim arg As String = IO.Path.Combine(browser, "IExplore.exe.arg")
            ' The browser runs as a separate process that the click does not wait for, so the test
            ' polls up to 50 times at 100 ms, about five seconds.
            For wait As Integer = 1 To 50
                If IO.File.Exists(arg) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.Equal(IO.Directory.GetCurrentDirectory() & "\IppanName_help.htm", IO.File.ReadAllText(arg))
            Assert.True(IO.File.Exists(IO.Path.Combine(IO.Directory.GetCurrentDirectory(), "IppanName_help.htm")))
        Finally
            ' Restoring PATH in Finally keeps the fake browser out of later tests, even when an
            ' assertion fails.
            Environment.SetEnvironmentVariable("PATH", path)
        End Try
    End Sub

End Class
