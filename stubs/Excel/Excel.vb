' Stand-in: Microsoft Excel ("Excel.Application"), reached late-bound through CreateObject.
' Only the members the code calls (ClassExcel, DevArrangeFloorCircle, FacilityAssets, DevHelp).
' This machine's VB runtime finds a class by its ProgId in the calling assembly and in the *.dll/
' *.exe beside it, so this file is linked as source into DevClassLib.
'
' A workbook is a plain UTF-8 text file (with any name, .xlsx included), tab separated:
'   #<sheet name>[<TAB><template area, e.g. A1:Z100>[<TAB><print area, e.g. $A$1:$J$40>]]
'   <row number><TAB><value of column A><TAB><value of column B>...
' A "#" line starts a sheet; the rows after it give its cells (blank rows are left out). The
' template area stands for the cells the template formats: it counts in UsedRange as Excel's
' formatted cells do, and ClearContents keeps it. Values holding a tab, quote or line break are
' quoted ("" for a quote). Open reads this; SaveAs/SaveCopyAs write it. PrintOut and PrintPreview
' write the printed sheet the same way to <temp folder>\<book name>.txt (there is no printer);
' PrintPreview and a Visible application also show the text in a window titled with the book name.
' Formatting (fonts, alignment, borders, number formats, page setup) is accepted and kept on the
' object only; pictures keep their place and size but are not written.
Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Excel

    <ProgId("Excel.Application")>
    Public Class Application
        ''' <summary>
        ''' DisplayAlerts is never read in this stub, and no dialog is ever shown.
        ''' </summary>
        Public DisplayAlerts As Boolean = True
        Public Selection As Object
        Public ActiveCell As Range
        Friend Clipboard As Range
        Friend ReadOnly Books As New List(Of Workbook)
        Private _window As Form

        ' 開いているブック（Open だけを使う）
        Public Function Workbooks() As Application
            ' Workbooks returns the application itself rather than a collection, so only Open
            ' works through it. Excel's Workbooks collection also offers Count, Item and Add.
            Return Me
        End Function

        Public Function Open(FileName As String) As Workbook
            Books.Add(New Workbook(Me, FileName))
            Return Books.Last()
        End Function

        Public Property Visible As Boolean
            Get
                Return _window IsNot Nothing
            End Get
            Set(value As Boolean)
                If _window IsNot Nothing Then _window.Close()
                _window = Nothing
                If value AndAlso Books.Count > 0 Then
                    ' Visible shows a read-only text window of the most recently opened book
                    ' instead of Excel's own window.
                    _window = Window(Books.Last().Name, Books.Last().Text(Books.Last().List))
                    _window.Show()
                End If
            End Set
        End Property

        Public Sub Quit()
            Visible = False
            Books.Clear()
        End Sub

        ' ブックの内容を表示する画面（タイトルはブック名：AppActivate はこれを探す）
        Friend Shared Function Window(name As String, text As String) As Form
            Dim f As New Form With {.Text = name & " - Excel", .Width = 800, .Height = 600}
            f.Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .WordWrap = False, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .Text = text})
            Return f
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly App As Application
        Friend ReadOnly List As New List(Of Worksheet)
        Public FullName As String

        Friend Sub New(app As Application, fileName As String)
            Me.App = app
            FullName = fileName
            Dim ws As Worksheet = Nothing
            ' Open parses the tab-separated text format described above, not a real workbook file.
            Using p As New FileIO.TextFieldParser(fileName, System.Text.Encoding.UTF8) With {.Delimiters = {vbTab}, .HasFieldsEnclosedInQuotes = True, .TrimWhiteSpace = False}
                Do Until p.EndOfData
                    Dim f() As String = p.ReadFields()
                    If f(0).StartsWith("#") Then
                        ws = New Worksheet(Me, f(0).Substring(1))
                        List.Add(ws)
                        If f.Length > 1 AndAlso f(1) <> "" Then ws.FmtRows = ws.Rng(f(1)).R2 : ws.FmtCols = ws.Rng(f(1)).C2
                        If f.Length > 2 Then ws.PageSetup.PrintArea = f(2)
                    Else
                        For c As Integer = 1 To f.Length - 1
                            ws.Cells(CInt(f(0)), c).Value = f(c)
                        Next
                    End If
                Loop
            End Using
        End Sub

        Public Function Name() As String
            Return Path.GetFileName(FullName)
        End Function

        ' 引数なしは全シート（Count）、番号（1から）または名前（大文字小文字を区別しない）は1枚
        Public Function Sheets(Optional Index As Object = Nothing) As Object
            ' With no index, a List(Of Worksheet) is returned. Its Count matches Excel's, but its
            ' indexer starts at 0, whereas Excel's Sheets.Item starts at 1.
            If Index Is Nothing Then Return List
            If TypeOf Index Is String Then Return List.First(Function(s) String.Equals(s.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
            Return List(CInt(Index) - 1)
        End Function

        Public Sub Close(Optional SaveChanges As Boolean = False)
            If SaveChanges Then SaveAs(FullName)
            App.Books.Remove(Me)
        End Sub

        Public Sub SaveAs(FileName As String)
            SaveCopyAs(FileName)
            FullName = FileName
        End Sub

        Public Sub SaveCopyAs(FileName As String)
            File.WriteAllText(FileName, Text(List))
        End Sub

        Friend Function Text(sheets As IEnumerable(Of Worksheet)) As String
            Dim sb As New System.Text.StringBuilder
            For Each ws In sheets
                sb.Append("#" & ws.Name & vbTab & If(ws.FmtRows > 0 AndAlso ws.FmtCols > 0, ws.Rng(ws.Cells(1, 1), ws.Cells(ws.FmtRows, ws.FmtCols)).Address(False, False), "") & vbTab & ws.PageSetup.PrintArea & vbCrLf)
                For Each r In ws.Values.Keys.Select(Function(p) p.Y).Distinct().OrderBy(Function(y) y)
                    sb.Append(r)
                    For c As Integer = 1 To ws.Values.Keys.Where(Function(p) p.Y = r).Max(Function(p) p.X)
                        Dim v As String = CStr(ws.Cells(r, c).Value)
                        If v IsNot Nothing AndAlso v.IndexOfAny({ControlChars.Tab, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then v = """" & v.Replace("""", """""") & """"
                        sb.Append(vbTab & v)
                    Next
                    sb.Append(vbCrLf)
                Next
            Next
            Return sb.ToString()
        End Function
    End Class

    Public Class PageSetup
        Public PrintTitleRows, PrintTitleColumns As String
        Public PrintArea As String = ""
    End Class

    Public Class Worksheet
        Friend Const MaxRow As Integer = 1048576, MaxCol As Integer = 16384
        Friend ReadOnly Book As Workbook
        Friend ReadOnly Values As New Dictionary(Of Point, Object)   ' X=列, Y=行
        Friend ReadOnly Widths As New Dictionary(Of Integer, Double)
        Friend ReadOnly Pics As New List(Of Shape)
        Friend FmtRows, FmtCols As Integer
        Friend RowHeight As Double = 15
        Public Name As String
        Public PageSetup As New PageSetup
        Public ReadOnly AutoFilterMode As Boolean = False

        Friend Sub New(book As Workbook, name As String)
            Me.Book = book
            Me.Name = name
        End Sub

        ''' <summary>
        ''' Activate does nothing here; no active sheet is tracked, unlike Excel.
        ''' </summary>
        Public Sub Activate()
        End Sub

        ' 引数なしはシート全体
        Public Function Cells(Optional RowIndex As Integer = 0, Optional ColumnIndex As Integer = 0) As Range
            If RowIndex = 0 Then Return New Range(Me, 1, 1, MaxRow, MaxCol)
            Return New Range(Me, RowIndex, ColumnIndex, RowIndex, ColumnIndex)
        End Function

        ' 引数なしは全行（Count は行数）、行番号または "1:36"
        Public Function Rows(Optional RowIndex As Object = Nothing) As Range
            If RowIndex Is Nothing Then Return New Range(Me, 1, 1, MaxRow, MaxCol, "R")
            Dim s As String = CStr(RowIndex)
            Return Rng(If(s.Contains(":"), s, s & ":" & s))
        End Function

        Public Function Columns() As Range
            Return New Range(Me, 1, 1, MaxRow, MaxCol, "C")
        End Function

        ' "A1"、"$A$1:$J$40"、"3:12"（行）、または 2つのセルで囲む範囲。代入は Value への代入（配列も）
        Public Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Object
            Get
                Return Rng(Cell1, Cell2)
            End Get
            Set(value As Object)
                Rng(Cell1, Cell2).Value = value
            End Set
        End Property

        Friend Function Rng(cell1 As Object, Optional cell2 As Object = Nothing) As Range
            If cell2 IsNot Nothing Then
                Dim a As Range = Rng(cell1), b As Range = Rng(cell2)
                Return New Range(Me, Math.Min(a.R1, b.R1), Math.Min(a.C1, b.C1), Math.Max(a.R2, b.R2), Math.Max(a.C2, b.C2))
            End If
            If TypeOf cell1 Is Range Then Return cell1
            Dim p() As String = CStr(cell1).Replace("$", "").ToUpper().Split(":"c)
            Dim a1() As Integer = Parse(p(0), 1), a2() As Integer = Parse(p(p.Length - 1), 2)
            Return New Range(Me, Math.Min(a1(0), a2(0)), Math.Min(a1(1), a2(1)), Math.Max(a1(0), a2(0)), Math.Max(a1(1), a2(1)))
        End Function

        ' "B12" → {12, 2}。行だけ・列だけのときは start(1) か end(2) の端
        Private Function Parse(a As String, side As Integer) As Integer()
            Dim letters As String = New String(a.TakeWhile(Function(ch) Char.IsLetter(ch)).ToArray())
            Dim c As Integer = 0
            For Each ch In letters
                c = c * 26 + AscW(ch) - 64
            Next
            Dim digits As String = a.Substring(letters.Length)
            Return {If(digits = "", If(side = 1, 1, MaxRow), CInt(digits)), If(c = 0, If(side = 1, 1, MaxCol), c)}
        End Function

        ' 値のあるセルとテンプレートの範囲を囲む範囲
        Public Function UsedRange() As Range
            Dim keys As New List(Of Point)(Values.Keys)
            If FmtRows > 0 AndAlso FmtCols > 0 Then keys.AddRange({New Point(1, 1), New Point(FmtCols, FmtRows)})
            If keys.Count = 0 Then Return Cells(1, 1)
            Return New Range(Me, keys.Min(Function(p) p.Y), keys.Min(Function(p) p.X), keys.Max(Function(p) p.Y), keys.Max(Function(p) p.X))
        End Function

        ' 引数なしは Insert で画像を置く入口、番号（1から）は置いた画像
        Public Function Pictures(Optional Index As Integer = 0) As Object
            If Index = 0 Then Return Me
            Return Pics(Index - 1)
        End Function

        Public Function Shapes() As Worksheet
            Return Me
        End Function

        ' 画像を選択セルの位置に元の大きさで置く
        Public Function Insert(Filename As String) As Shape
            Dim at As Range = If(Book.App.ActiveCell, Cells(1, 1))
            Return AddPicture(Filename, True, True, at.Left, at.Top, -1, -1)
        End Function

        ' 幅・高さ -1 は元の大きさ
        Public Function AddPicture(Filename As String, LinkToFile As Boolean, SaveWithDocument As Boolean, Left As Single, Top As Single, Width As Single, Height As Single) As Shape
            Dim s As New Shape(Book.App, Filename) With {.Left = Left, .Top = Top, .Width = Width, .Height = Height}
            If Width < 0 Then s.ScaleWidth(1, True) : s.ScaleHeight(1, True)
            Pics.Add(s)
            Return s
        End Function

        ' シートを複製して Before の前に入れる
        Public Sub Copy(Before As Worksheet)
            ' The copy is named "<name> (2)" but gets no pictures, unlike Excel, which copies a
            ' sheet's shapes too. Only an insertion point before a sheet is supported.
            Dim ws As New Worksheet(Book, Name & " (2)") With {.FmtRows = FmtRows, .FmtCols = FmtCols, .RowHeight = RowHeight}
            ws.PageSetup.PrintArea = PageSetup.PrintArea
            For Each kv In Values : ws.Values.Add(kv.Key, kv.Value) : Next
            For Each kv In Widths : ws.Widths.Add(kv.Key, kv.Value) : Next
            Book.List.Insert(Book.List.IndexOf(Before), ws)
        End Sub

        ' コピーした範囲を貼り付ける
        Public Sub Paste(Destination As Range)
            Book.App.Clipboard.CopyTo(Destination)
        End Sub

        Public Sub Delete()
            Book.List.Remove(Me)
        End Sub

        ''' <summary>
        ''' ShowAllData does nothing, and AutoFilterMode is always False in this stub.
        ''' </summary>
        Public Sub ShowAllData()
        End Sub

        Public Sub PrintPreview()
            PrintOut()
            Application.Window(Book.Name, Book.Text({Me})).ShowDialog()
        End Sub

        Public Sub PrintOut(Optional ActivePrinter As String = "")
            ' The ActivePrinter argument is ignored, and the sheet is written to a text file
            ' instead of being printed.
            File.WriteAllText(Path.Combine(Path.GetTempPath(), Book.Name & ".txt"), Book.Text({Me}))
        End Sub

        ' 行（または列）first から count 本を削除し、後ろを詰める
        Friend Sub Remove(rows As Boolean, first As Integer, count As Integer)
            Dim moved As New List(Of KeyValuePair(Of Point, Object))(Values)
            Values.Clear()
            For Each kv In moved
                Dim n As Integer = If(rows, kv.Key.Y, kv.Key.X)
                If n >= first AndAlso n < first + count Then Continue For
                If n >= first + count Then n -= count
                Values(If(rows, New Point(kv.Key.X, n), New Point(n, kv.Key.Y))) = kv.Value
            Next
            If rows Then FmtRows -= Math.Max(0, Math.Min(FmtRows, first + count - 1) - first + 1) Else FmtCols -= Math.Max(0, Math.Min(FmtCols, first + count - 1) - first + 1)
        End Sub

        Friend Function ColPoints(c As Integer) As Double
            ' Width in points is approximated as characters times 5.25 plus 3.75; the default 8.43
            ' gives 48 points. Excel's real conversion depends on the workbook's standard font.
            Return If(Widths.ContainsKey(c), Widths(c), 8.43) * 5.25 + 3.75
        End Function
    End Class

    Public Class Range
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer
        Private ReadOnly Kind As String     ' Count の数え方："R"=行数、"C"=列数、""=セル数
        Public Font As New Font
        Public HorizontalAlignment, VerticalAlignment, PageBreak As Integer
        Public WrapText, Hidden As Boolean
        Public NumberFormatLocal As String

        Friend Sub New(sheet As Worksheet, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, Optional kind As String = "")
            Me.Sheet = sheet : Me.R1 = r1 : Me.C1 = c1 : Me.R2 = r2 : Me.C2 = c2 : Me.Kind = kind
        End Sub

        ' 1セルは値、複数セルは 1 始まりの Object(,)。代入は 1つの値か 2次元配列（左上から）
        Public Property Value As Object
            Get
                Dim v As Object = Nothing
                If R1 = R2 AndAlso C1 = C2 Then Sheet.Values.TryGetValue(New Point(C1, R1), v) : Return v
                Dim a As Array = Array.CreateInstance(GetType(Object), {R2 - R1 + 1, C2 - C1 + 1}, {1, 1})
                For r As Integer = R1 To R2
                    For c As Integer = C1 To C2
                        a.SetValue(Sheet.Cells(r, c).Value, r - R1 + 1, c - C1 + 1)
                    Next
                Next
                Return a
            End Get
            Set(value As Object)
                For r As Integer = R1 To R2
                    For c As Integer = C1 To C2
                        Dim v As Object = value
                        If TypeOf value Is Array Then
                            Dim a As Array = value
                            ' The array must be two-dimensional, because GetLowerBound(1) throws
                            ' on a one-dimensional array, which Excel would accept as one row.
                            ' Cells beyond a smaller array are cleared here, whereas Excel writes
                            ' #N/A.
                            Dim i As Integer = r - R1 + a.GetLowerBound(0), j As Integer = c - C1 + a.GetLowerBound(1)
                            v = If(i <= a.GetUpperBound(0) AndAlso j <= a.GetUpperBound(1), a.GetValue(i, j), Nothing)
                        End If
                        If TypeOf v Is String AndAlso CStr(v).StartsWith("'") Then v = CStr(v).Substring(1)   ' 先頭の ' は文字列の印
                        ' Strings are stored as given, so "123" stays text; Excel would convert it
                        ' to a number.
                        If v Is Nothing OrElse v.ToString() = "" Then Sheet.Values.Remove(New Point(c, r)) Else Sheet.Values(New Point(c, r)) = v
                    Next
                Next
            End Set
        End Property

        ' 数式は持たず、値として入れる（"1" は数 1）
        Public WriteOnly Property FormulaR1C1 As String
            Set(value As String)
                ' A formula such as "=R1C1+1" is stored as plain text and never evaluated, unlike
                ' Excel.
                Me.Value = If(IsNumeric(value), CObj(CDbl(value)), value)
            End Set
        End Property

        Public Function Row() As Integer
            Return R1
        End Function

        Public Function Column() As Integer
            Return C1
        End Function

        Public Function Count() As Integer
            Return If(Kind = "R", R2 - R1 + 1, If(Kind = "C", C2 - C1 + 1, (R2 - R1 + 1) * (C2 - C1 + 1)))
        End Function

        Public Function Rows() As Range
            Return New Range(Sheet, R1, C1, R2, C2, "R")
        End Function

        Public Function Columns() As Range
            Return New Range(Sheet, R1, C1, R2, C2, "C")
        End Function

        Public Function EntireRow() As Range
            Return New Range(Sheet, R1, 1, R2, Worksheet.MaxCol)
        End Function

        Public Function EntireColumn() As Range
            Return New Range(Sheet, 1, C1, Worksheet.MaxRow, C2)
        End Function

        Public Function Address(Optional RowAbsolute As Boolean = True, Optional ColumnAbsolute As Boolean = True) As String
            Dim one = Function(r As Integer, c As Integer)
                          Dim s As String = ""
                          Do While c > 0
                              s = ChrW(65 + (c - 1) Mod 26) & s
                              c = (c - 1) \ 26
                          Loop
                          Return If(ColumnAbsolute, "$", "") & s & If(RowAbsolute, "$", "") & r
                      End Function
            Return one(R1, C1) & If(R1 = R2 AndAlso C1 = C2, "", ":" & one(R2, C2))
        End Function

        Public Function Offset(RowOffset As Integer, ColumnOffset As Integer) As Range
            Return New Range(Sheet, R1 + RowOffset, C1 + ColumnOffset, R2 + RowOffset, C2 + ColumnOffset)
        End Function

        ' xlUp(-4162)/xlToLeft(-4159)：手前で値のある最初のセル、無ければ端のセル
        Public Function [End](Direction As Integer) As Range
            Dim up As Boolean = (Direction = -4162)
            ' Any direction other than -4162 is treated as xlToLeft. The nearest filled cell
            ' before the start is taken, so from a filled cell with filled cells above it, Excel
            ' goes to the top of that block while this stub moves only one cell.
            Dim hits = Sheet.Values.Keys.Where(Function(p) If(up, p.X = C1 AndAlso p.Y < R1, p.Y = R1 AndAlso p.X < C1)).Select(Function(p) If(up, p.Y, p.X)).ToList()
            Dim n As Integer = If(hits.Count > 0, hits.Max(), 1)
            Return If(up, Sheet.Cells(n, C1), Sheet.Cells(R1, n))
        End Function

        Public Sub [Select]()
            Sheet.Book.App.Selection = Me
            Sheet.Book.App.ActiveCell = Sheet.Cells(R1, C1)
        End Sub

        Private Function Holds(k As Point) As Boolean
            Return k.Y >= R1 AndAlso k.Y <= R2 AndAlso k.X >= C1 AndAlso k.X <= C2
        End Function

        Public Sub ClearContents()
            For Each p In Sheet.Values.Keys.Where(AddressOf Holds).ToList()
                Sheet.Values.Remove(p)
            Next
        End Sub

        ' 列全体なら列を、それ以外は行を削除して詰める
        Public Sub Delete()
            ' Any range that does not span every row deletes its entire rows. Excel's Delete on a
            ' partial range shifts only those cells.
            If R1 = 1 AndAlso R2 = Worksheet.MaxRow Then Sheet.Remove(False, C1, C2 - C1 + 1) Else Sheet.Remove(True, R1, R2 - R1 + 1)
        End Sub

        ' 貼り付け先なしはクリップボードへ
        Public Sub Copy(Optional Destination As Range = Nothing)
            If Destination Is Nothing Then Sheet.Book.App.Clipboard = Me Else CopyTo(Destination)
        End Sub

        ' 貼り付け先の同じ大きさの範囲を、この範囲の値で置き換える
        Friend Sub CopyTo(d As Range)
            Dim src = Sheet.Values.Where(Function(kv) Holds(kv.Key)).ToList()
            ' Only values are copied; Excel also copies formats.
            d.Sheet.Rng(d.Sheet.Cells(d.R1, d.C1), d.Sheet.Cells(d.R1 + R2 - R1, d.C1 + C2 - C1)).ClearContents()
            For Each kv In src
                d.Sheet.Values(New Point(kv.Key.X - C1 + d.C1, kv.Key.Y - R1 + d.R1)) = kv.Value
            Next
        End Sub

        ' Operation:=4（乗算）：数値のセルにコピー元の左上の値を掛ける。書式は受け付けるだけ
        Public Sub PasteSpecial(Optional Paste As Integer = -4104, Optional Operation As Integer = -4142, Optional SkipBlanks As Boolean = False, Optional Transpose As Boolean = False)
            ' Paste, SkipBlanks and Transpose are ignored, and operations other than multiply do
            ' nothing. Every target cell is multiplied by the clipboard's top-left value, whereas
            ' Excel uses the matching source cell.
            Dim m As Object = Sheet.Book.App.Clipboard.Sheet.Cells(Sheet.Book.App.Clipboard.R1, Sheet.Book.App.Clipboard.C1).Value
            For Each p In Sheet.Values.Keys.Where(AddressOf Holds).ToList()
                If Operation = 4 AndAlso IsNumeric(Sheet.Values(p)) AndAlso IsNumeric(m) Then Sheet.Values(p) = CDbl(Sheet.Values(p)) * CDbl(m)
            Next
        End Sub

        Public Function Borders(Optional Index As Integer = 0) As Border
            ' A fresh Border is returned on each call, so a LineStyle set on it is not kept
            ' anywhere.
            Return New Border
        End Function

        Public Property ColumnWidth As Double
            Get
                Return If(Sheet.Widths.ContainsKey(C1), Sheet.Widths(C1), 8.43)
            End Get
            Set(value As Double)
                For c As Integer = C1 To C2
                    Sheet.Widths(c) = value
                Next
            End Set
        End Property

        ' 行の高さはシートで1つ（コードはシート全体にだけ設定する）
        Public WriteOnly Property RowHeight As Double
            Set(value As Double)
                Sheet.RowHeight = value
            End Set
        End Property

        Public Function Top() As Double
            Return (R1 - 1) * Sheet.RowHeight
        End Function

        Public Function Height() As Double
            Return (R2 - R1 + 1) * Sheet.RowHeight
        End Function

        Public Function Left() As Double
            Return Enumerable.Range(1, C1 - 1).Sum(Function(c) Sheet.ColPoints(c))
        End Function

        Public Function Width() As Double
            Return Enumerable.Range(C1, C2 - C1 + 1).Sum(Function(c) Sheet.ColPoints(c))
        End Function
    End Class

    Public Class Font
        Public Name As String
        Public Size As Double
    End Class

    Public Class Border
        Public LineStyle As Integer
    End Class

    Public Class Shape
        Private ReadOnly App As Application
        Private ReadOnly Size As SizeF     ' 画像の元の大きさ（ポイント）
        Public Left, Top, Width, Height As Double
        Public LockAspectRatio As Boolean = True

        Friend Sub New(app As Application, fileName As String)
            Me.App = app
            ' GDI+ は MONO_IOMAP を通さないので、ファイルは IO で開く
            Using fs As IO.Stream = IO.File.OpenRead(fileName), img As Image = Image.FromStream(fs)
                ' 解像度の無い画像（0 dpi）は 96 dpi とみなす
                Size = New SizeF(img.Width * 72.0F / If(img.HorizontalResolution > 0, img.HorizontalResolution, 96), img.Height * 72.0F / If(img.VerticalResolution > 0, img.VerticalResolution, 96))
            End Using
        End Sub

        Public Function ShapeRange() As Shape
            Return Me
        End Function

        Public Sub [Select]()
            App.Selection = Me
        End Sub

        Public Sub ScaleWidth(Factor As Single, RelativeToOriginalSize As Boolean)
            Width = If(RelativeToOriginalSize, Size.Width, Width) * Factor
        End Sub

        Public Sub ScaleHeight(Factor As Single, RelativeToOriginalSize As Boolean)
            Height = If(RelativeToOriginalSize, Size.Height, Height) * Factor
        End Sub
    End Class

End Namespace
