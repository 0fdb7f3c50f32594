' Stand-in for the vendor's WinForms utility types (tool tips, appearance, alignment) that the
' settings form's designer sets. They only style the window: the values are kept and not used.
Namespace DevExpress.Utils

    Public Enum DefaultBoolean
        [True]
    End Enum

    Public Enum HorzAlignment
        Center
    End Enum

    Public Enum Locations
        [Default]
        Top
    End Enum

    Public Enum WordWrap
        NoWrap
    End Enum

    Public Enum ToolTipIconType
        Hand
    End Enum

    Public Class ToolTipItem
        Public Property Text As String
        Public Property LeftIndent As Integer
    End Class

    Public Class ToolTipTitleItem
        Inherits ToolTipItem
    End Class

    Public Class SuperToolTip
        Public ReadOnly Property Items As New List(Of ToolTipItem)
    End Class

    Public Class AppearanceOptions
        Public Property UseTextOptions As Boolean
    End Class

    Public Class TextOptions
        Public Property HAlignment As HorzAlignment
        Public Property WordWrap As WordWrap
    End Class

    Public Class AppearanceObject
        Public ReadOnly Property Options As New AppearanceOptions
        Public ReadOnly Property TextOptions As New TextOptions
    End Class

End Namespace
