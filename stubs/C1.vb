' Stand-ins for the ComponentOne WinForms controls (C1.Win.*) that UC1 uses, which can't be had here:
' each derives from the nearest WinForms control and holds only the members UC1 sets or calls.
Imports System.ComponentModel

Namespace C1.Win.C1Command

    Public Enum TabStyleEnum
        ListStyleTabs
    End Enum

    Public Enum VisualStyle
        ExplorerBarToolBar
    End Enum

    Public Class C1DockingTab
        Inherits TabControl
        Implements ISupportInitialize

        Public Property TabsSpacing As Integer
        Public Property TabStyle As TabStyleEnum
        Public Property VisualStyle As VisualStyle
        Public Property VisualStyleBase As VisualStyle

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout()
        End Sub
    End Class

    Public Class C1DockingTabPage
        Inherits TabPage
    End Class

End Namespace

Namespace C1.Win.C1List

    Public Enum DataModeEnum
        AddItem
    End Enum

    Public Class PreviewSettings
        Public Property Location As Point
        Public Property Size As Size
        Public Property ZoomFactor As Integer
    End Class

    Public Class PrintSettings
        Public Property PageSettings As Printing.PageSettings
    End Class

    ''' <summary>A list filled by AddItem, one row a call.</summary>
    Public Class C1List
        Inherits ListBox
        Implements ISupportInitialize

        Public Property AddItemSeparator As Char
        Public Property AlternatingRows As Boolean
        Public Property Caption As String
        Public Property DataMode As DataModeEnum
        Public Property DeadAreaBackColor As Color
        Public ReadOnly Property Images As New List(Of Image)
        Public Property MatchEntryTimeout As Long
        Public ReadOnly Property PreviewInfo As New PreviewSettings
        Public ReadOnly Property PrintInfo As New PrintSettings
        Public Property RowSubDividerColor As Color
        Public Property ShowHeaderCheckBox As Boolean
        Public Property PropBag As String
        Public Property ExtendRightColumn As Boolean
        Public Property Titles As String

        ''' <summary>
        ''' The string is only stored in this stub, whereas C1List splits it at AddItemSeparator
        ''' into the column captions.
        ''' </summary>
        Public Sub AddItemTitles(ByVal titles As String)
            Me.Titles = titles
        End Sub

        ''' <summary>
        ''' Each call adds the whole string as a single ListBox row here, with AddItemSeparator
        ''' ignored, whereas C1List splits the row into its columns at that separator.
        ''' </summary>
        Public Sub AddItem(ByVal row As String)
            Items.Add(row)
        End Sub

        Public Sub ClearItems()
            Items.Clear()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub
    End Class

End Namespace

Namespace C1.Win.C1Input

    Public Enum VisualStyle
        Office2007Blue
        Office2010
    End Enum

    Public Enum DropDownControlButtonFlags
        DropDown = 1
    End Enum

    Public Class C1Button
        Inherits Button

        Public Property VisualStyleBaseStyle As VisualStyle
    End Class

    Public Class C1TextBox
        Inherits TextBox
        Implements ISupportInitialize

        Public Property BorderColor As Color
        Public Property TextDetached As Boolean

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout()
        End Sub
    End Class

    Public Class CalculatorSettings
        Public Property BackColor As Color
        Public Property VisualStyle As VisualStyle
        Public Property VisualStyleBaseStyle As VisualStyle
    End Class

    ''' <summary>A box for a number: Value shows in Text.</summary>
    Public Class C1NumericEdit
        Inherits C1TextBox

        Public ReadOnly Property Calculator As New CalculatorSettings
        Public Property VisibleButtons As DropDownControlButtonFlags
        Public Property VisualStyleBaseStyle As VisualStyle

        Public Property Value As Object
            Get
                If IsNumeric(Text) Then Return CDec(Text)
                Return DBNull.Value
            End Get
            Set(ByVal value As Object)
                Text = CStr(value)
            End Set
        End Property
    End Class

End Namespace

Namespace C1.Win.C1SuperTooltip

    Public Class C1SuperLabel
        Inherits Label
    End Class

End Namespace
