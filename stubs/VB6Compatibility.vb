' Stand-in for Microsoft.VisualBasic.Compatibility.VB6 (the VB6 compatibility library, not to be
' had here): the control arrays and the list and twips helpers that src/ calls.

Namespace Global.Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>A VB6 control array: members joined by SetIndex under sparse Short indexes.</summary>
    Public MustInherit Class ControlArrayBase(Of T As Control)
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly members As New SortedDictionary(Of Short, T)

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Sub SetIndex(ByVal ctl As T, ByVal index As Short)
            members(index) = ctl
            Joined(ctl)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Short) As T
            Get
                Return members(index)
            End Get
        End Property

        Protected Overridable Sub Joined(ByVal ctl As T)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadioButtonArray
        Inherits ControlArrayBase(Of RadioButton)

        ''' <summary>Raised with the member whose Checked changed as the sender.</summary>
        Public Event CheckedChanged As EventHandler

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Protected Overrides Sub Joined(ByVal ctl As RadioButton)
            AddHandler ctl.CheckedChanged, AddressOf MemberCheckedChanged
        End Sub

        Private Sub MemberCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent CheckedChanged(sender, e)
        End Sub
    End Class

    Public Class TextBoxArray
        Inherits ControlArrayBase(Of TextBox)

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class LabelArray
        Inherits ControlArrayBase(Of Label)

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class RichTextBoxArray
        Inherits ControlArrayBase(Of RichTextBox)

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Module Support
        ' VB6 measured in twips: 1440 to the inch, 15 to a pixel at 96 dpi.
        Private Const TwipsPerPixel As Double = 15

        ' ItemData kept beside each list, by item index, as VB6's ListBox.ItemData was.
        Private ReadOnly itemDataTable As New ConditionalWeakTable(Of Control, Dictionary(Of Integer, Integer))

        Public Sub SetItemData(ByVal list As Control, ByVal index As Integer, ByVal data As Integer)
            CheckIndex(list, index)
            itemDataTable.GetOrCreateValue(list)(index) = data
        End Sub

        Public Function GetItemData(ByVal list As Control, ByVal index As Integer) As Integer
            CheckIndex(list, index)
            Dim data As Integer = 0
            Dim table As Dictionary(Of Integer, Integer) = Nothing
            If itemDataTable.TryGetValue(list, table) Then table.TryGetValue(index, data)
            Return data
        End Function

        Public Function GetItemString(ByVal list As Control, ByVal index As Integer) As String
            CheckIndex(list, index)
            Return Items(list)(index).ToString()
        End Function

        Private Function Items(ByVal list As Control) As IList
            If TypeOf list Is ComboBox Then Return DirectCast(list, ComboBox).Items
            Return DirectCast(list, ListBox).Items
        End Function

        Private Sub CheckIndex(ByVal list As Control, ByVal index As Integer)
            If index < 0 OrElse index >= Items(list).Count Then
                Throw New ArgumentOutOfRangeException("index", index, "Invalid list index")
            End If
        End Sub

        ''' <summary>
        ''' The conversion is fixed at 15 twips per pixel, which is right only at 96 dpi. The
        ''' compatibility library's conversions use the screen's actual resolution, so results
        ''' differ on other displays.
        ''' </summary>
        Public Function PixelsToTwipsX(ByVal x As Double) As Double
            Return x * TwipsPerPixel
        End Function

        Public Function PixelsToTwipsY(ByVal y As Double) As Double
            Return y * TwipsPerPixel
        End Function

        Public Function TwipsToPixelsY(ByVal y As Double) As Double
            Return y / TwipsPerPixel
        End Function

        ''' <summary>
        ''' This is the same fixed 15, where the library reports the screen's real vertical twips
        ''' per pixel.
        ''' </summary>
        Public Function TwipsPerPixelY() As Single
            Return CSng(TwipsPerPixel)
        End Function
    End Module
End Namespace
