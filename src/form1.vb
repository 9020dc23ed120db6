' Loads drug data once at startup and then serves two linked searches from memory. Form1_Load
' reads twelve Excel sheets into table y2 and one CSV into table y1 through Jet OLE DB, while
' Form2 shows a growing progress bar of squares. Button1 filters y2 by a substring of the general
' name into ListView1. L_Filter takes the selected row's code, matches it by prefix against y1 and
' lists the products in ListView2. ListV_Add and ListV_Add2 must run before any search, because
' the handlers resize the column headers they create.
Imports System.Windows.Forms
Imports System.Data.OleDb

Public Class Form1

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Filled only in Form1_Load. The handlers filter each table's shared DefaultView, so the last
    ''' RowFilter and Sort stay on the table between searches.
    ''' </summary>
    Private ds As New DataSet
    Private exePath As String
    Private cId As ColumnHeader
    Private cName As ColumnHeader
    Private cKika As ColumnHeader
    Private c2Id0 As ColumnHeader
    Private c2Name As ColumnHeader
    Private c2Money As ColumnHeader
    Private c2Id As ColumnHeader

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '処理開始を表示
        Dim f As Object = New Form2
        f.Show()
        f.Refresh()

        'もし半角になっていたらいけないので強制的に全角にする
        TextBox1.ImeMode = ImeMode.Katakana

        'ListView 項目追加 1つめ
        Call ListV_Add()
        'ListView 項目追加 2つめ
        Call ListV_Add2()

        ' Taken from the current directory rather than the executable's location, so the drug_data
        ' folder and the help file are found relative to wherever the process was started.
        exePath = System.IO.Directory.GetCurrentDirectory

        '最初の表示は1度だけソースから表示させ、2度目からはdsから表示する
        'xls 読み込み 1つめ
        Dim Connect As OleDbConnection = New OleDbConnection
        Dim Adapter As OleDbDataAdapter = New OleDbDataAdapter
        Dim OleCmd As OleDbCommand = New OleDbCommand
        Dim ProgressMsg As String = "■"
        Dim SorceNo As Integer = 1
        ' Reads 1.xls through 11.xls, and every Fill appends to y2 with the same three columns.
        ' The progress text shows one square on the first pass and eleven on the last. The later
        ' stages then show 12, 13 and 14 squares.
        Do While SorceNo <= 11
            f.ProgressMsg = ProgressMsg
            Application.DoEvents()
            ProgressMsg &= "■"
            Connect.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & exePath & "\drug_data\" & SorceNo & ".xls;Extended Properties=""Excel 8.0;HDR=No"""
            With OleCmd
                ' With HDR=No, columns are named F1, F2 and so on. Grouping on F1, F3 and F4
                ' collapses duplicate rows, and First picks one F2 per group. Rows with an empty
                ' F1 or the label 区分 are dropped. The result columns F2, F3 and F4 become data(0),
                ' data(1) and data(2) in Button1_Click.
                .CommandText = "SELECT First(F2) As F2, F3, F4 FROM [告示$] GROUP BY F1, F3, F4 HAVING F1 Is Not Null And F1 <> '区分'"
                .Connection = Connect
            End With

            Adapter.SelectCommand = OleCmd
            Adapter.Fill(ds, "y2")
            Connect.Close()

            SorceNo += 1
        Loop

        'xls 読み込み 2つめ
        f.ProgressMsg = ProgressMsg
        Application.DoEvents()
        ProgressMsg &= "■"
        Connect.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & exePath & "\drug_data\data.xls;Extended Properties=""Excel 8.0;HDR=No"""
        With OleCmd
            ' Same query as the loop, except that F2 passes through StrConv with mode 8 before
            ' First.
            .CommandText = "SELECT First(StrConv(F2, 8)) As F2, F3, F4 FROM [告示$] GROUP BY F1, F3, F4 HAVING F1 Is Not Null And F1 <> '区分'"
            .Connection = Connect
        End With

        Adapter.SelectCommand = OleCmd
        Adapter.Fill(ds, "y2")
        Connect.Close()

        'csv 読み込み
        f.ProgressMsg = ProgressMsg
        Application.DoEvents()
        ProgressMsg &= "■"
        ' For the text driver, Data Source is the folder and the file name y.csv serves as the
        ' table. F12 is cast to Double so that sorting on it is numeric.
        Connect.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & exePath & "\drug_data\;Extended Properties=""text;HDR=No;FMT=Delimited"""
        With OleCmd
            .CommandText = "Select F3, F5, CDbl([F12]) AS F12, F32 From y.csv"
            .Connection = Connect
        End With

        Adapter.SelectCommand = OleCmd
        Adapter.Fill(ds, "y1")
        Connect.Close()

        'DataTable と 列名
        f.ProgressMsg = ProgressMsg
        Application.DoEvents()
        Dim TBL As DataTable = ds.Tables("y1")
        ' The renames must run in this order. Renaming column 2 to F3 while column 0 is still
        ' named F3 would raise a duplicate-name error. Afterwards F1 is the code, F2 the name, F3
        ' the price and F4 the key that L_Filter matches.
        TBL.Columns(0).ColumnName = "F1"
        TBL.Columns(1).ColumnName = "F2"
        TBL.Columns(2).ColumnName = "F3"
        TBL.Columns(3).ColumnName = "F4"

        f.Close()
        f.Dispose()

        Activate()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim DV As New DataView

        '検索文字列が空だったら
        If TextBox1.Text = "" Then Return

        'LIKE検索で抽出する
        DV = ds.Tables("y2").DefaultView
        ' Doubling single quotes keeps the typed text inside the filter literal. The % on both
        ' sides makes this a substring match on the general name.
        DV.RowFilter = "F3 Like '%" & TextBox1.Text.Replace("'", "''") & "%'"

        'ソートする
        DV.Sort = "F3"

        ListView1.Items.Clear()

        Dim data As DataRowView
        Dim WK As ListViewItem
        For Each data In DV
            WK = ListView1.Items.Add(data(0), ListView1.Items.Count)
            WK.SubItems.Add(data(1))
            WK.SubItems.Add(data(2))
        Next

        '幅調整 0でないと反応しない
        cId.Width = 0
        cName.Width = -2
        cKika.Width = -2
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Call L_Filter()
    End Sub

    Private Sub L_Filter()

        Dim DV As New DataView
        Dim OneF As Integer = 9
        Dim strWork1, strWork2, strWork3 As String

        '選択内容を取得
        For Each Item As ListViewItem In ListView1.SelectedItems
            strWork1 = Item.SubItems(0).Text
            strWork2 = Item.SubItems(1).Text
            strWork3 = Item.SubItems(2).Text
        Next

        '検索用に桁数縮小
        If strWork1 = "" Then Return
        ' The code must have at least nine characters, or Substring throws. For example, code
        ' 123456789AB becomes 123456789.
        strWork1 = strWork1.Substring(0, OneF)

        'LIKE検索で抽出する
        DV = ds.Tables("y1").DefaultView
        ' This is a prefix match. For example, it becomes F4 like '123456789%', and the rows are
        ' then sorted by price (F3).
        DV.RowFilter = "F4 like '" & strWork1 & "%'"

        'ソートする
        DV.Sort = "F3"

        ListView2.Items.Clear()

        Dim data As DataRowView
        Dim WK As ListViewItem
        For Each data In DV
            WK = ListView2.Items.Add(data(0), ListView2.Items.Count)
            WK.SubItems.Add(data(1))
            WK.SubItems.Add(data(2))
            WK.SubItems.Add(data(3))
        Next

        '幅調整 0でないと反応しない
        c2Id0.Width = 0
        c2Name.Width = -2
        c2Money.Width = -2
        c2Id.Width = 0

        '表題変更
        Label1.Text = "【一般名：" & strWork2 & "　規格：" & strWork3 & "】　な医薬品　" & ListView2.Items.Count & "件"
    End Sub

    Private Sub ListV_Add()
        '見た目
        ListView1.View = View.Details
        '項目ラベルの編集　禁止
        ListView1.LabelEdit = False
        '項目の順番入れ替え　禁止
        ListView1.AllowColumnReorder = False
        '一行選択
        ListView1.FullRowSelect = True
        '罫線
        ListView1.GridLines = True
        'フォーカス消しても選択状態のまま
        ListView1.HideSelection = False

        'カラムの定義
        cId = New ColumnHeader
        cName = New ColumnHeader
        cKika = New ColumnHeader
        With cId
            .Text = "コード"
            .TextAlign = HorizontalAlignment.Left
        End With
        With cName
            .Text = "一般名"
            .TextAlign = HorizontalAlignment.Left
        End With
        With cKika
            .Text = "規格"
            .TextAlign = HorizontalAlignment.Left
        End With

        'ListView への追加
        Dim myColumns() As ColumnHeader = {cId, cName, cKika}
        ListView1.Columns.AddRange(myColumns)
        ' Width is set after AddRange so the code column starts hidden. Button1_Click still reads
        ' it as the item's main text.
        cId.Width = 0

    End Sub

    Private Sub ListV_Add2()
        '見た目
        ListView2.View = View.Details
        '項目ラベルの編集　禁止
        ListView2.LabelEdit = False
        '項目の順番入れ替え　禁止
        ListView2.AllowColumnReorder = False
        '一行選択
        ListView2.FullRowSelect = True
        '罫線
        ListView2.GridLines = True
        'フォーカス消しても選択状態のまま
        ListView2.HideSelection = False
        ' ０ の列は処理から外す

        'カラムの定義
        c2Id0 = New ColumnHeader
        c2Name = New ColumnHeader
        c2Money = New ColumnHeader
        c2Id = New ColumnHeader

        With c2Id0
            .Text = "コード"
            .TextAlign = HorizontalAlignment.Left
        End With
        With c2Name
            .Text = "医薬品名"
            .TextAlign = HorizontalAlignment.Left
        End With
        With c2Money
            .Text = "薬価"
            .TextAlign = HorizontalAlignment.Left
        End With
        With c2Id
            .Text = "コード"
            .TextAlign = HorizontalAlignment.Left
        End With

        'ListView への追加
        Dim myColumns() As ColumnHeader = {c2Id0, c2Name, c2Money, c2Id}
        ListView2.Columns.AddRange(myColumns)
        ' ListView2 has four columns. The first and last hold codes and are hidden, matching the
        ' four values L_Filter adds per row.
        c2Id0.Width = 0
        c2Id.Width = 0
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        'Enter が押されたか調べる
        If e.KeyChar = ControlChars.Cr Then
            '押された時は音を消す
            e.Handled = True
            ' Enter only moves focus to Button1, so a second Enter runs the search. Setting
            ' Handled suppresses the beep.
            Button1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Clears the box every time it gains focus, so each search starts from empty input.
    ''' </summary>
    Private Sub TextBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Enter
        '全選択でなかったらいやなので無条件に初期化
        TextBox1.Text = ""
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Call L_Filter()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call L_Filter()
    End Sub

    Private Sub ListView1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListView1.KeyPress
        'Enter が押されたか調べる
        If e.KeyChar = ControlChars.Cr Then
            '押された時は音を消す
            e.Handled = True
            ' As in the text box, Enter moves focus to Button2 instead of running L_Filter
            ' directly.
            Button2.Focus()
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        'help.htmを開く
        Dim psi As New System.Diagnostics.ProcessStartInfo
        psi.FileName = "IExplore.exe"
        ' The path is wrapped in quotes so a directory with spaces stays a single argument to
        ' IExplore.exe.
        psi.Arguments = """" & exePath & "\IppanName_help.htm"""
        psi.WindowStyle = ProcessWindowStyle.Normal
        System.Diagnostics.Process.Start(psi)

    End Sub

End Class
