''' <summary>
''' Holds the settings for one report print. These cover the stored procedure and its parameters,
''' section layout text, header and footer lines, free-item and discount options, where to record
''' print counts, and printer cutter and cash drawer sequences.
''' </summary>
Public Class PrintParams
    Implements System.ICloneable
    Public SettingNo As Integer
    Public SettingName As String
    Public ModuleID As Integer
    Public StoredProcedureName As String
    Public Parameters As MyParameterCollection
    Public InputDefaultParameters As MyParameterCollection
    Public ResultNames As String
    Public SectionHeadings As String
    Public SectionOrders As String
    Public SectionPrintTags As String
    Public HeaderMessages() As String
    Public FooterMessages() As String
    Public BeginningSortCols As String
    Public TrailingSortCols As String
    Public FreeColsForFreeItems As String
    Public BlankColsForFreeItems As String
    Public DiscountCaption As String
    Public IsHavingFree As Boolean
    Public IsHavingDiscount As Boolean
    Public HashFreeForFreeItems As Hashtable
    Public HashBlankForFreeItems As Hashtable
    Public PrintCountCriteria As String
    Public PrintCountTable As String
    Public AutoCutter As Short
    Public AutoCutterSeq As String
    Public CashDrawer As Short
    Public CashDrawerSequence As String
    Public reportid As Integer
    Public selectmode As String
    ''' <summary>
    ''' MemberwiseClone makes a shallow copy, so the copy and the original share the same parameter
    ''' collections, message arrays and hashtables, and a change to their contents through one shows
    ''' in the other.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function
End Class
