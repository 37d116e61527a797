' Stand-in for FarPoint Spread cell types: only the members this program calls.
Namespace FarPoint.Win
    Public Enum ButtonAlign
        Left
        Right
    End Enum

    Public Enum AutoSearch
        None
        SingleCharacter
        MultipleCharacter
    End Enum

    ''' <summary>
    ''' The constructor ignores every argument in this stub, so no colour, thickness or sides are
    ''' kept, whereas Spread's LineBorder holds them and uses them to draw the cell border.
    ''' </summary>
    Public Class LineBorder
        Public Sub New(color As Color, thickness As Integer, left As Boolean, top As Boolean, right As Boolean, bottom As Boolean)
        End Sub
    End Class
End Namespace

Namespace FarPoint.Win.Spread.CellType
    Public Enum EditorValue
        [String]
        Index
        ItemData
    End Enum

    ' A cell type turns the stored Value into display text (Format) and typed text into a Value (Parse).
    Public MustInherit Class BaseCellType
        Public Overridable Function Format(v As Object) As String
            Return Str(v)
        End Function

        Public Overridable Function Parse(s As String) As Object
            Return s
        End Function

        Friend Shared Function Str(v As Object) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            If TypeOf v Is [Enum] Then Return CStr(Convert.ToInt64(v))
            If TypeOf v Is IConvertible Then Return CStr(v)
            Return v.ToString()
        End Function
    End Class

    Public Class TextCellType : Inherits BaseCellType : End Class

    Public Class GeneralCellType : Inherits BaseCellType : End Class

    Public Class NumberCellType : Inherits BaseCellType
        Public Property DecimalPlaces As Integer = 2
        Public Property MinimumValue As Double = -99999999999999.0
        Public Property MaximumValue As Double = 99999999999999.0

        Public Overrides Function Format(v As Object) As String
            Dim d As Double
            If Not Double.TryParse(Str(v), d) Then Return Str(v)
            Return d.ToString("F" & DecimalPlaces)
        End Function

        Public Overrides Function Parse(s As String) As Object
            Dim d As Double
            If Not Double.TryParse(s, d) Then Return Nothing
            Return Math.Min(MaximumValue, Math.Max(MinimumValue, d))
        End Function
    End Class

    Public Class CheckBoxCellType : Inherits BaseCellType
        Public Overrides Function Format(v As Object) As String
            Return CStr(ToBool(v))
        End Function

        Public Overrides Function Parse(s As String) As Object
            Return ToBool(s)
        End Function

        Friend Shared Function ToBool(v As Object) As Boolean
            Dim s = Str(v), b As Boolean
            If Boolean.TryParse(s, b) Then Return b
            Return IsNumeric(s) AndAlso Val(s) <> 0
        End Function
    End Class

    Public Class ButtonCellType : Inherits BaseCellType
        Public Property Text As String = ""
        Public Property ButtonColor2 As Color
    End Class

    ' EditorValue decides what Value holds: the item index, the item's ItemData string, or the text itself.
    Public Class ComboBoxCellType : Inherits BaseCellType
        Public Property Items As String() = {}
        Public Property ItemData As String()
        Public Property EditorValue As EditorValue
        Public Property Editable As Boolean
        Public Property AutoSearch As FarPoint.Win.AutoSearch
        Public Property ButtonAlign As FarPoint.Win.ButtonAlign

        Public Overrides Function Format(v As Object) As String
            Dim s = Str(v), i = -1
            If EditorValue = EditorValue.Index AndAlso IsNumeric(s) Then i = CInt(Val(s))
            If EditorValue = EditorValue.ItemData AndAlso ItemData IsNot Nothing Then i = Array.IndexOf(ItemData, s)
            If Items IsNot Nothing AndAlso i >= 0 AndAlso i < Items.Length Then Return Items(i)
            Return s
        End Function

        Public Overrides Function Parse(s As String) As Object
            Dim i = If(Items Is Nothing, -1, Array.IndexOf(Items, s))
            Return If(i < 0, s, ValueAt(i))
        End Function

        Friend Function ValueAt(i As Integer) As Object
            If EditorValue = EditorValue.Index Then Return i
            If EditorValue = EditorValue.ItemData AndAlso ItemData IsNot Nothing AndAlso i < ItemData.Length Then Return ItemData(i)
            Return Items(i)
        End Function
    End Class
End Namespace
