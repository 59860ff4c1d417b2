' Stand-in for the ActiveReports report controls (Label, TextBox, Line) and the
' section classes that hold them. Written from what SK5018 calls; units are points.
Namespace DataDynamics.ActiveReports

    Public Enum NewPage
        None
        Before
        After
        BeforeAfter
    End Enum

    Public Enum RepeatStyle
        None
        OnPage
    End Enum

    Public Enum SummaryType
        None
        SubTotal
        GrandTotal
        PageNumber
        PageCount
    End Enum

    Public Enum TextAlignment
        Left
        Center
        Right
    End Enum

    ' Base of every control in a section.
    Public MustInherit Class ReportControl
        Public Property Name As String = ""
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
        Public Property Visible As Boolean = True
        Public Property DataField As String = ""
    End Class

    ' Common part of Label and TextBox.
    Public MustInherit Class TextControl
        Inherits ReportControl
        Public Property Text As String = ""
        Public Property Alignment As TextAlignment = TextAlignment.Left
        Public Property FontSize As Single = 9
        Public Property Bold As Boolean
    End Class

    Public Class Label
        Inherits TextControl
    End Class

    Public Class TextBox
        Inherits TextControl
        Public Property OutputFormat As String = ""
        Public Property SummaryType As SummaryType = SummaryType.None
        ' Name of the GroupHeader whose group a SubTotal covers.
        Public Property SummaryGroup As String = ""
    End Class

    Public Class Line
        Inherits ReportControl
        Public Property X1 As Single
        Public Property Y1 As Single
        Public Property X2 As Single
        Public Property Y2 As Single
        Public Property LineWeight As Single = 1
    End Class

    Public Class ControlCollection
        Inherits System.Collections.ObjectModel.Collection(Of ReportControl)
    End Class

    Public Class SectionCollection
        Inherits System.Collections.ObjectModel.Collection(Of Section)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As Section
            Get
                For Each s As Section In Me
                    If String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase) Then Return s
                Next
                Throw New ArgumentException("No section named " & name)
            End Get
        End Property
    End Class

    ' Base of the report sections.
    Public MustInherit Class Section
        Public Property Name As String = ""
        Public Property Height As Single
        Public Property Visible As Boolean = True
        Public Property NewPage As NewPage = NewPage.None
        Public Property BackColor As Color = Color.Empty
        Public ReadOnly Property Controls As New ControlCollection
        Friend ReadOnly PendingBookmarks As New List(Of String)

        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)

        ' The bookmark points at the page where this section is placed.
        Public Sub AddBookmark(ByVal text As String)
            PendingBookmarks.Add(text)
        End Sub

        Friend Sub RaiseFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class ReportHeader
        Inherits Section
    End Class

    Public Class PageHeader
        Inherits Section
    End Class

    Public Class GroupHeader
        Inherits Section
        ' A new group starts when this field's value changes; empty = one group for the report.
        Public Property DataField As String = ""
        Public Property RepeatStyle As RepeatStyle = RepeatStyle.None
    End Class

    Public Class Detail
        Inherits Section
    End Class

    Public Class GroupFooter
        Inherits Section
    End Class

    Public Class PageFooter
        Inherits Section
    End Class

    Public Class ReportFooter
        Inherits Section
    End Class

End Namespace
