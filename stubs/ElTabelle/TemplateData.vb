' 代替部品 (stand-in): 明細グリッドのテンプレート・列挙・イベント引数 — replaces the third-party multi-row grid library, not the original code.
Imports System.ComponentModel
Imports System.Globalization

Namespace GrapeCity.Win.ElTabelle

    ' セル定義: 1 セルずつ ";" で区切り "key,見出し,幅,flags"。flags: E 入力可, C チェックボックス, N 数値 (右寄せ),
    ' Z 空と 0 を同じに扱う (空白で表示し、Text は "0")
    ' 例 "JAN,商品ｺｰﾄﾞ,120,E;KOSU,数量,70,EN;chkDelete,取消,44,EC"
    <TypeConverter(GetType(TemplateDataConverter))>
    Public Class TemplateData
        Friend mlstCell As New List(Of String())     ' {key, 見出し, 幅, flags}

        Public Sub New(strText As String)
            For Each strCell As String In If(strText, "").Split(";"c)
                If strCell.Trim() = "" Then Continue For
                Dim strF() As String = (strCell & ",,,").Split(","c)
                mlstCell.Add(New String() {strF(0).Trim(), strF(1).Trim(), strF(2).Trim(), strF(3).Trim().ToUpper()})
            Next
        End Sub
    End Class

    ' resx の文字列からテンプレートを作る
    Public Class TemplateDataConverter
        Inherits TypeConverter

        Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As CultureInfo, value As Object) As Object
            If TypeOf value Is String Then Return New TemplateData(CStr(value))
            Return MyBase.ConvertFrom(context, culture, value)
        End Function
    End Class

    Public Enum MKeyAction
        EnterCell
        BeginInCol
        Delete
        ExitEditEnterItem
    End Enum

    Public Enum EditType
        ReadWrite
        [ReadOnly]
    End Enum

    Public Enum CellNotifyEvents
        CheckChanged
        ButtonClick
    End Enum

    Public Enum MoveStatus
        Programmatic
        MouseClick
        EnterKeyIsPressed
        TabKeyIsPressed
        ArrowKeyUpIsPressed
        ArrowKeyDownIsPressed
    End Enum

    Public Enum DirectionMode
        Disable
        Horizontal
        Vertical
        Both
    End Enum

    ' セル位置 (MRow, テンプレートの列, MRow 内の行 = 常に 0)
    Public Structure MPosition
        Public ReadOnly Property MRow As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property Row As Integer

        Public Sub New(intMRow As Integer, intColumn As Integer, intRow As Integer)
            MRow = intMRow
            Column = intColumn
            Row = intRow
        End Sub
    End Structure

    Public Class MCellNotifyEventArgs
        Inherits EventArgs
        Public ReadOnly Property Name As CellNotifyEvents

        Public Sub New(enmName As CellNotifyEvents)
            Name = enmName
        End Sub
    End Class

    Public Class MEnterEditEventArgs
        Inherits EventArgs
    End Class

    ' Cancel = True でカーソルをセルに留める
    Public Class MLeaveCellEventArgs
        Inherits CancelEventArgs
        Public ReadOnly Property MoveStatus As MoveStatus

        Public Sub New(enmStatus As MoveStatus)
            MoveStatus = enmStatus
        End Sub
    End Class

    ' セル (Item, ActiveCell)。Text は編集中ならその文字列、でなければ値の文字列
    Public Class MCell
        Private ReadOnly mrs As MultiRowSheet
        Private ReadOnly mintRow, mintCol As Integer

        Friend Sub New(objSheet As MultiRowSheet, intRow As Integer, intCol As Integer)
            mrs = objSheet
            mintRow = intRow
            mintCol = intCol
        End Sub

        Public Property Value As Object
            Get
                Return mrs.fncGetValue(mintRow, mintCol)
            End Get
            Set(value As Object)
                mrs.subSetValue(mintRow, mintCol, value)
            End Set
        End Property

        Public Property Text As String
            Get
                Return mrs.fncGetText(mintRow, mintCol)
            End Get
            Set(value As String)
                mrs.subSetText(mintRow, mintCol, value)
            End Set
        End Property
    End Class

    ' MRows(i): 背景色 (設定すると交互色より優先)
    Public Class MRow
        Private ReadOnly mrs As MultiRowSheet
        Private ReadOnly mdgvRow As DataGridViewRow

        Friend Sub New(objSheet As MultiRowSheet, objRow As DataGridViewRow)
            mrs = objSheet
            mdgvRow = objRow
        End Sub

        Public Property BackColor As Color
            Get
                Return mdgvRow.DefaultCellStyle.BackColor
            End Get
            Set(value As Color)
                mdgvRow.Tag = value
                mrs.subPaintRow(mdgvRow.Index)
            End Set
        End Property
    End Class

    ' RowHeaders(mrow, 0, 0).Caption: 行ヘッダーの文字
    Public Class MRowHeader
        Private ReadOnly mdgvRow As DataGridViewRow

        Friend Sub New(objRow As DataGridViewRow)
            mdgvRow = objRow
        End Sub

        Public Property Caption As String
            Get
                Return CStr(mdgvRow.HeaderCell.Value)
            End Get
            Set(value As String)
                mdgvRow.HeaderCell.Value = value
            End Set
        End Property
    End Class

    Public Class MRowHeaders
        Private ReadOnly mdgv As DataGridView
        Public Property MaxMHeaders As Integer          ' 保持のみ

        Friend Sub New(dgv As DataGridView)
            mdgv = dgv
        End Sub

        Default Public ReadOnly Property Item(intMRow As Integer, intColumn As Integer, intRow As Integer) As MRowHeader
            Get
                Return New MRowHeader(mdgv.Rows(intMRow))
            End Get
        End Property
    End Class

    Public Class MRowFooters
        Public Property MaxMFooters As Integer          ' 保持のみ
    End Class

    Public Class MColumnHeaders
        Public Property AllowResize As DirectionMode    ' 保持のみ (列幅は常に変更不可)
    End Class

    ' キー割当て。動作 -1 はグリッドでは何もしない (キーはフォームへ流れる)
    Public Class MShortcuts
        Friend mdicKey As New Dictionary(Of Keys, Integer())

        Public Sub Add(enmKey As Keys, enmActions() As MKeyAction)
            mdicKey(enmKey) = Array.ConvertAll(enmActions, Function(a) CInt(a))
        End Sub

        Public Sub Add(enmKey As Keys, intActions() As Integer)
            mdicKey(enmKey) = intActions
        End Sub
    End Class

End Namespace
