Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization
Namespace DALDADEX.ODListControl
    ''' <summary>
    ''' The converter lets the form designer write each item as a call to the four-argument
    ''' constructor (text, image, height, font), so items rebuilt from designer code come back with
    ''' Selectable True and no user object.
    ''' </summary>
    <System.ComponentModel.TypeConverterAttribute(GetType(ODItemConverter))> _
    Public Class ODItem
        Implements IDisposable
        Implements IComparable
        ''' <summary>
        ''' Disposed together with the item, whether it came from a constructor clone or was set
        ''' through the Image property.
        ''' </summary>
        Private _Image As System.Drawing.Image
        Private _Font As System.Drawing.Font
        ''' <summary>
        ''' Zero means OnMeasureItem uses its default row height of 13.
        ''' </summary>
        Private _ItemHeight As Integer
        Private _UserObject As Object
        ''' <summary>
        ''' Shown text. When it is empty or Nothing, ToString falls back to the user object.
        ''' </summary>
        Private _Text As String
        ''' <summary>
        ''' When False, OnDrawItem draws the item's text gray instead of black.
        ''' </summary>
        Private _Selectable As Boolean = True
        Public Sub New()
            Me._Text = "New item"
        End Sub
        Public Sub New(ByVal text As String)
            Me._Text = text
        End Sub
        Public Sub New(ByVal text As String, ByVal selectable As Boolean)
            Me._Text = text
            Me._Selectable = selectable
        End Sub
        Public Sub New(ByVal text As String, ByVal itemImage As System.Drawing.Image, ByVal itemHeight As Integer, ByVal Font As System.Drawing.Font)
            ' Both full constructors clone the image and font, so the item owns copies it can
            ' dispose without touching the caller's objects.
            If Not IsNothing(itemImage) Then _Image = DirectCast(itemImage.Clone(), System.Drawing.Image)
            If Not IsNothing(Font) Then _Font = DirectCast(Font.Clone(), System.Drawing.Font)
            _ItemHeight = itemHeight
            Me._Text = text
        End Sub
        ''' <summary>
        ''' userObj is shown only when text is empty or Nothing, through ToString.
        ''' </summary>
        Public Sub New(ByVal userObj As Object, ByVal text As String, ByVal itemImage As System.Drawing.Image, ByVal itemHeight As Integer, ByVal Font As System.Drawing.Font)
            If Not IsNothing(itemImage) Then _Image = DirectCast(itemImage.Clone(), System.Drawing.Image)
            If Not IsNothing(Font) Then _Font = DirectCast(Font.Clone(), System.Drawing.Font)
            _ItemHeight = itemHeight
            Me._UserObject = userObj
            Me._Text = text
        End Sub
        Public Property ItemHeight() As Integer
            Get
                Return Me._ItemHeight
            End Get
            Set(ByVal Value As Integer)
                Me._ItemHeight = Value
            End Set
        End Property
        Public Property Image() As System.Drawing.Image
            Get
                Return Me._Image
            End Get
            Set(ByVal Value As System.Drawing.Image)
                If Not IsNothing(Me._Image) AndAlso Not Me._Image Is Value Then Me._Image.Dispose()
                Me._Image = Value
            End Set
        End Property

        ''' <summary>
        ''' Follows the designer's ShouldSerialize convention, so Image is written to generated code
        ''' only when an image is set.
        ''' </summary>
        Public Function ShouldSerializeImage() As Boolean
            Return (Not IsNothing(_Image))
        End Function

        Public Property DisplayText() As String
            Get
                Return Me._Text
            End Get
            Set(ByVal Value As String)
                Me._Text = Value
            End Set
        End Property
        Public Property UserObject() As Object
            Get
                Return Me._UserObject
            End Get
            Set(ByVal Value As Object)
                Me._UserObject = Value
            End Set
        End Property
        Public Property Font() As System.Drawing.Font
            Get
                Return Me._Font
            End Get
            Set(ByVal Value As System.Drawing.Font)
                Me._Font = Value
            End Set
        End Property

        Public Property Selectable() As Boolean
            Get
                Return _Selectable
            End Get
            Set(ByVal Value As Boolean)
                _Selectable = Value
            End Set
        End Property

        Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
        ''' <summary>
        ''' Resources are released only on the True path, which is the one Dispose takes.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                ' The item disposes whatever Image and Font it holds at that moment, including
                ' objects assigned through the properties. Such objects must not be shared with
                ' other items or used after the item is removed.
                If Not IsNothing(_Image) Then _Image.Dispose()
                If Not IsNothing(_Font) Then _Font.Dispose()
            End If
        End Sub
        Public Overrides Function ToString() As String
            ' Len returns 0 for Nothing, so a Nothing text also falls through. For example,
            ' Add(42) stores text Nothing and displays "42".
            If Len(_Text) > 0 Then Return _Text
            If Not IsNothing(UserObject) Then Return UserObject.ToString()
            Return String.Empty
        End Function
        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            ' With a Nothing argument this item reports itself greater, so it sorts after Nothing.
            If IsNothing(obj) = True OrElse IsNothing(obj.ToString) Then
                Return 1
            Else
                ' Compares the displayed strings using culture-sensitive rules. Sort relies on
                ' this through Array.Sort.
                Return String.Compare(ToString(), obj.ToString())
            End If
        End Function

    End Class

    Public Class ODItemConverter
        Inherits TypeConverter

        Public Sub New()
            MyBase.New()
        End Sub

        Public Overloads Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            ' InstanceDescriptor is the type the designer's code serializer asks for when it emits
            ' a constructor call.
            If destinationType Is GetType(InstanceDescriptor) Then
                Return True
            End If
            Return MyBase.CanConvertTo(context, destinationType)
        End Function
        Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is GetType(InstanceDescriptor) Then
                With (CType(value, ODItem))
                    ' Looks the constructor up by exact parameter types. The values passed below
                    ' must stay in the same order.
                    Dim constructor As System.Reflection.ConstructorInfo = GetType(ODItem).GetConstructor(New System.Type() {GetType(String), GetType(Image), GetType(Integer), GetType(Font)})
                    Return New InstanceDescriptor(constructor, New Object() {.DisplayText, .Image, .ItemHeight, .Font})
                End With
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function
    End Class

    Public Class ODItems
        Inherits System.Windows.Forms.ListBox.ObjectCollection
        ''' <summary>
        ''' Kept so that additions can repaint the owning list.
        ''' </summary>
        Private _ListBox As ODList
        Public Sub New(ByVal ODList As ODList)
            MyBase.new(ODList)
            _ListBox = ODList
        End Sub
        Default Public Overloads Property Item(ByVal Index As Integer) As ODItem
            Get
                ' Out-of-range reads return Nothing instead of throwing. The cast fails if the
                ' stored entry is not an ODItem, so everything added must be an ODItem.
                If Index < 0 Or Index > MyBase.Count - 1 Then Return Nothing
                Return DirectCast(MyBase.Item(Index), ODItem)
            End Get
            Set(ByVal Value As ODItem)
                ' Out-of-range writes are dropped without an error.
                If Index < 0 Or Index >= MyBase.Count Then Exit Property
                MyBase.Item(Index) = Value
            End Set
        End Property
        ''' <summary>
        ''' Entries are passed through unwrapped, so the array must already hold ODItem objects.
        ''' </summary>
        Public Overloads Sub Addrange(ByVal items() As Object)
            MyBase.AddRange(items)
        End Sub

        Private Function AddItem(ByVal userObj As Object, ByVal Text As String, ByVal image As System.Drawing.Image, ByVal itemHeight As Integer, ByVal Font As System.Drawing.Font) As Integer
            AddItem = MyBase.Add(New ODItem(userObj, Text, image, itemHeight, Font))
            ' Repaints after each add so the new row is measured and drawn.
            _ListBox.Invalidate()
        End Function
        Private Function AddItem(ByVal Text As String, ByVal selectable As Boolean) As Integer
            AddItem = MyBase.Add(New ODItem(Text, selectable))
            _ListBox.Invalidate()
        End Function
        Overloads Function Add(ByVal Text As String) As Integer
            ' A string is stored both as the user object and as the text.
            Return AddItem(Text, Text, Nothing, 0, Nothing)
        End Function

        Overloads Function Add(ByVal O As Object) As Integer
            ' No text is given, so the displayed string comes from O.ToString.
            Return AddItem(O, Nothing, Nothing, 0, Nothing)
        End Function

        Overloads Function Add(ByVal item As Object, ByVal image As System.Drawing.Image, ByVal itemHeight As Integer, ByVal Font As System.Drawing.Font) As Integer
            ' The empty text likewise makes the item display item.ToString.
            Return AddItem(item, "", image, itemHeight, Font)
        End Function

        Overloads Function Add(ByVal Text As String, ByVal selectable As Boolean) As Integer
            Return AddItem(Text, selectable)
        End Function
        ''' <summary>
        ''' Ignores out-of-range indexes. Otherwise it removes the entry first and then disposes its
        ''' image and font, so the removed item must not be reused.
        ''' </summary>
        Public Function RemoveAt(ByVal Index As Integer) As Integer
            If Index < 0 OrElse Index >= Me.Count Then Exit Function
            Dim tmpItem As ODItem = DirectCast(MyBase.Item(Index), ODItem)
            MyBase.RemoveAt(Index)
            tmpItem.Dispose()
        End Function
    End Class
    <Serializable()> _
    Public Class ODList
        Inherits System.Windows.Forms.ListBox
        ''' <summary>
        ''' Raised when the left button goes down and comes up on the image of the same item.
        ''' </summary>
        Public Event ImageClick(ByVal source As Object, ByVal e As ODImageClickEventArgs)
        Private _Items As ODItems
        ''' <summary>
        ''' Pixel gap placed before images and text and added to row heights.
        ''' </summary>
        Private ReadOnly _Border As Integer = 2
        Public Sub New()
            MyBase.New()
            ' The collection is built here, or already by CreateItemCollection when the base list
            ' asks for it during its own construction, as Mono's does.
            If _Items Is Nothing Then _Items = New ODItems(Me)
            ' Variable owner-draw makes the base list raise MeasureItem for every row, which is
            ' what lets each item have its own height.
            MyBase.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        End Sub
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing = True Then
                Dim Counter As Integer
                ' Disposes every item's image and font before the control itself is released.
                For Counter = _Items.Count - 1 To 0 Step -1
                    _Items.Item(Counter).Dispose()
                Next
            End If
            MyBase.Dispose(disposing)
        End Sub
        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
        Public Overloads ReadOnly Property Items() As ODItems
            Get
                ' The cast holds because CreateItemCollection returns the ODItems instance.
                Return DirectCast(MyBase.Items, ODItems)
            End Get
        End Property
        <System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Protected Overrides Function CreateItemCollection() As System.Windows.Forms.ListBox.ObjectCollection
            If _Items Is Nothing Then _Items = New ODItems(Me)
            Return _Items
        End Function
        Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
            Try
                MyBase.OnDrawItem(e)
                If (e.Index < 0) Then Exit Sub

                ' The row is cleared to white first. The image, the selection tint and the text
                ' are then painted over it in that order.
                Dim sBrush As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(System.Drawing.Color.White)
                e.Graphics.FillRectangle(sBrush, e.Bounds.Left, e.Bounds.Top, e.Bounds.Width, e.Bounds.Height)
                sBrush.Dispose()

                Dim Item As ODItem = Me._Items.Item(e.Index)
                ' ImageWidth stays 0 when there is no image, so the text then starts right after
                ' the border.
                Dim Image As System.Drawing.Image = Item.Image, ImageWidth As Integer

                If Not Image Is Nothing Then
                    ImageWidth = Image.Width
                    ' The image is drawn at its own size and centred vertically. For example, a
                    ' row 26 high with a 20-pixel image puts the image top 1 + 3 = 4 pixels below
                    ' the row top.
                    e.Graphics.DrawImage(Image, e.Bounds.Left + _Border, e.Bounds.Top + 1 + (e.Bounds.Height - Image.Height) \ 2, ImageWidth, Image.Height)
                End If

                If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                    ' The semi-transparent blue (alpha 92) is drawn after the image, so the image
                    ' stays visible through the tint.
                    Dim RectangularColor As Brush = New SolidBrush(Color.FromArgb(92, Color.Blue))
                    e.Graphics.FillRectangle(RectangularColor, e.Bounds.Left, e.Bounds.Top, e.Bounds.Width, e.Bounds.Height)
                    e.Graphics.DrawRectangle(SystemPens.WindowText, e.Bounds)
                    RectangularColor.Dispose()
                Else
                    ' Unselected rows get a white outline, which covers the dark frame a selected
                    ' row draws.
                    Dim outlinePen As Pen = New Pen(Color.White)
                    e.Graphics.DrawRectangle(outlinePen, e.Bounds)
                    outlinePen.Dispose()
                End If

                Dim ItemString As String = Item.ToString
                Dim ItemFont As Font = Item.Font

                ' Items without their own font use the control's font, both here and in
                ' OnMeasureItem, so measuring and drawing agree.
                If IsNothing(ItemFont) Then ItemFont = Me.Font
                Dim Size As Drawing.SizeF = e.Graphics.MeasureString(ItemString, ItemFont)
                Dim ItemStringHeight As Integer = Convert.ToInt32(Size.Height)

                If Item.Selectable Then
                    ' Text starts after the image plus the border and is centred vertically. For
                    ' example, a row 26 high with text 15 high gives an offset of (26 - 15) \ 2 =
                    ' 5.
                    e.Graphics.DrawString(ItemString, ItemFont, System.Drawing.Brushes.Black, e.Bounds.X + ImageWidth + _Border, e.Bounds.Y + (e.Bounds.Height - ItemStringHeight) \ 2)
                Else
                    e.Graphics.DrawString(ItemString, ItemFont, System.Drawing.Brushes.Gray, e.Bounds.X + ImageWidth + _Border, e.Bounds.Y + (e.Bounds.Height - ItemStringHeight) \ 2)
                End If
                e.DrawFocusRectangle()
            Catch ex As Exception
                ' Drawing errors are caught so that one bad item does not stop painting. They are
                ' logged only when both flags are set.
                If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "OnDrawItem")
            End Try
        End Sub

        Protected Overrides Sub OnMeasureItem(ByVal e As System.Windows.Forms.MeasureItemEventArgs)
            Try
                MyBase.OnMeasureItem(e)
                If (e.Index < 0) Then Exit Sub

                Dim Item As ODItem = Me._Items.Item(e.Index)
                Dim ItemString As String = Item.ToString
                Dim ItemFont As Font = Item.Font
                If IsNothing(ItemFont) Then ItemFont = Me.Font
                Dim Size As Drawing.SizeF = e.Graphics.MeasureString(ItemString, ItemFont)
                ' The row height is the largest of three values: ItemHeight (13 if zero) plus
                ' twice the border, the image height plus one border, and the measured text
                ' height.
                Dim ItemHeight As Integer = Item.ItemHeight

                If ItemHeight = 0 Then ItemHeight = 13
                ItemHeight += _Border * 2

                Dim Image As System.Drawing.Image = Item.Image
                ' For example, an ItemHeight of 0 becomes 13 + 4 = 17. A 24-pixel image then
                ' raises it to 26, and text measured at 15.6 leaves it at 26.
                If Not IsNothing(Image) AndAlso Image.Height > ItemHeight Then
                    ItemHeight = Image.Height + _Border
                End If

                If Size.Height > ItemHeight Then
                    ' Convert.ToInt32 rounds. For example, ItemHeight 20 becomes 24 with the
                    ' border, and text 30.4 high then gives 30.
                    ItemHeight = Convert.ToInt32(Size.Height)
                End If

                e.ItemHeight = ItemHeight
            Catch ex As Exception
                If LogErrors And LogExceptions Then LogExceptionToErrorLog(ex, Me, "OnMeasureItem")
            End Try
        End Sub

        ''' <summary>
        ''' Fixed to variable owner-draw and hidden from the property grid. Assigned values are
        ''' discarded because measuring and drawing depend on this mode.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property DrawMode() As System.Windows.Forms.DrawMode
            Get
                Return System.Windows.Forms.DrawMode.OwnerDrawVariable
            End Get
            Set(ByVal Value As System.Windows.Forms.DrawMode)
            End Set
        End Property
        ''' <summary>
        ''' Always single column and hidden from the property grid, because Windows Forms does not
        ''' combine multiple columns with variable owner-draw.
        ''' </summary>
        <Browsable(False)> _
        Public Overloads Property MultiColumn() As Boolean
            Get
                Return False
            End Get
            Set(ByVal Value As Boolean)
            End Set
        End Property
        Public Overloads Property Sorted() As Boolean
            Get
                Return MyBase.Sorted
            End Get
            Set(ByVal Value As Boolean)
                ' The current items are sorted on any assignment, whether the new value is True or
                ' False.
                MyBase.Sorted = Value
                Me.Sort()
                Me.Invalidate()
            End Set
        End Property
        Protected Overrides Sub Sort()
            ' The array is sized to the count, so an empty list gives an empty array and the loop
            ' does nothing.
            Dim Items(_Items.Count - 1) As ODItem
            Dim Counter As Integer
            _Items.CopyTo(Items, 0)
            ' Array.Sort uses ODItem.CompareTo, which orders items by their displayed string.
            System.Array.Sort(Items)
            For Counter = 0 To Items.Length - 1
                ' Writes each item back through the typed indexer, replacing the slots in place.
                _Items.Item(Counter) = Items(Counter)
            Next
        End Sub
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            ' Static local kept between messages. It holds the index of the item whose image
            ' received the last button-down, or -1.
            Static LastMouseDown As Integer = -1
            If Me.DesignMode = False AndAlso (m.Msg = &H201 OrElse m.Msg = &H202) Then 'WM_LBUTTONDOWN WM_LBUTTONUP
                ' LParam packs the client X in its low 16 bits and Y in its high 16 bits, both
                ' read as signed values.
                Dim b As Byte() = BitConverter.GetBytes(m.LParam.ToInt64())
                Dim X As Int16 = BitConverter.ToInt16(b, 0)
                Dim Y As Int16 = BitConverter.ToInt16(b, 2)
                If m.Msg = &H201 Then
                    LastMouseDown = ImageIndexFromPoint(X, Y)
                Else
                    Dim Index As Integer = ImageIndexFromPoint(X, Y)
                    ' A click counts only when down and up land on the same item's image. An index
                    ' of -1 means no image was hit.
                    If LastMouseDown = Index AndAlso Index <> -1 Then OnImageClick(New ODImageClickEventArgs(Index, X, Y))
                End If
            End If
            ' The base list still receives every message, so normal selection also happens on an
            ' image click.
            MyBase.WndProc(m)
        End Sub
        Protected Overridable Sub OnImageClick(ByVal e As ODImageClickEventArgs)
            RaiseEvent ImageClick(Me, e)
        End Sub
        Private Function ImageIndexFromPoint(ByVal X As Integer, ByVal Y As Integer) As Integer
            Dim Index As Integer = MyBase.IndexFromPoint(X, Y)
            ' IndexFromPoint returns a negative value when no item is under the point. That case,
            ' and any index past the end, map to -1.
            If (Index < 0) Or (Index > _Items.Count - 1) Then Return -1
            Dim Image As System.Drawing.Image = _Items.Item(Index).Image
            ' It is a hit only when X lies left of the image width, measured from the client edge.
            If Not Image Is Nothing AndAlso X < Image.Width Then Return Index
            Return -1
        End Function

        Private Sub ODList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SelectedIndexChanged

            If SelectedIndex >= 0 AndAlso Not _Items.Item(SelectedIndex).Selectable Then
            End If
        End Sub

    End Class
    ''' <summary>
    ''' Carries the item index and the client coordinates of the button-up that completed the image
    ''' click.
    ''' </summary>
    Public Class ODImageClickEventArgs
        Inherits EventArgs
        Private _Index As Integer
        Private _X As Integer
        Private _Y As Integer
        Public Sub New(ByVal Index As Integer, ByVal X As Integer, ByVal Y As Integer)
            _Index = Index
            _X = X
            _Y = Y
        End Sub
        Public ReadOnly Property Index() As Integer
            Get
                Return _Index
            End Get
        End Property
        Public ReadOnly Property X() As Integer
            Get
                Return _X
            End Get
        End Property
        Public ReadOnly Property Y() As Integer
            Get
                Return _Y
            End Get
        End Property

    End Class
End Namespace
