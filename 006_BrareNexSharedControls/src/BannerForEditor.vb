Imports System.ComponentModel

''' <summary>
''' Heading banner of an editor form: the image and "Caption ItemName" for a new or an edited item,
''' a watermark at the right, and the BannerField rows below the heading.
''' </summary>
Public Class BannerForEditor
    Inherits UserControl
    Implements IFormBanner

    ''' <summary>
    ''' The pixel height the banner folds to on a double click: a 16-pixel image at top 4 plus a
    ''' 4-pixel margin.
    ''' </summary>
    Private Const HeadingHeight As Integer = 24
    Private _IsNew As Boolean = False
    Private _ItemName As String = "Item"
    Private _Caption_New As String = "New"
    Private _Caption_Edit As String = "Edit"
    Private _Image_New As Image
    Private _Image_Edit As Image
    Private _Watermark As Image
    ''' <summary>
    ''' The height before the last fold. While it is 0 (never folded), double-clicking a banner that
    ''' is no taller than the heading changes nothing.
    ''' </summary>
    Private _ExpandedHeight As Integer = 0

    Public Sub New()
        ' Double buffering avoids flicker, because OnPaint draws the watermark, the image and the
        ' heading straight onto the control.
        DoubleBuffered = True
        BackColor = Color.White
    End Sub

    Public ReadOnly Property BannerContainer As ScrollableControl Implements IFormBanner.BannerContainer
        Get
            ' The banner is its own container, so banner fields are placed directly on this
            ' control.
            Return Me
        End Get
    End Property
    Public Property CaptionLeft As Integer = 12 Implements IFormBanner.CaptionLeft
    Public Property ValueLeft As Integer = 0 Implements IFormBanner.ValueLeft
    Public Property CaptionFont As Font = New Font("Tahoma", 8.25!, FontStyle.Bold) Implements IFormBanner.CaptionFont
    Public Property ValueFont As Font = New Font("Tahoma", 8.25!) Implements IFormBanner.ValueFont
    Public Property CaptionForeColor As Color = Color.Navy Implements IFormBanner.CaptionForeColor
    Public Property ValueForeColor As Color = Color.Black Implements IFormBanner.ValueForeColor
    Public Property SpaceSize As Integer = 8 Implements IFormBanner.SpaceSize
    ''' <summary>
    ''' When set, a double click folds the banner to its heading and back.
    ''' </summary>
    Public Property AllowCollapse As Boolean = False

    Public Property IsNew As Boolean
        Get
            Return _IsNew
        End Get
        Set(value As Boolean)
            _IsNew = value
            ' Only switching to a new item resets the fields. Setting False keeps their current
            ' values, and setting True again resets them again.
            If value Then ResetFields()
            Invalidate()
        End Set
    End Property
    Public Property ItemName As String
        Get
            Return _ItemName
        End Get
        Set(value As String)
            _ItemName = value
            Invalidate()
        End Set
    End Property
    Public Property Caption_New As String
        Get
            Return _Caption_New
        End Get
        Set(value As String)
            _Caption_New = value
            Invalidate()
        End Set
    End Property
    Public Property Caption_Edit As String
        Get
            Return _Caption_Edit
        End Get
        Set(value As String)
            _Caption_Edit = value
            Invalidate()
        End Set
    End Property
    Public Property Image_New As Image
        Get
            Return _Image_New
        End Get
        Set(value As Image)
            _Image_New = value
            Invalidate()
        End Set
    End Property
    Public Property Image_Edit As Image
        Get
            Return _Image_Edit
        End Get
        Set(value As Image)
            _Image_Edit = value
            Invalidate()
        End Set
    End Property
    Public Property Watermark As Image
        Get
            Return _Watermark
        End Get
        Set(value As Image)
            _Watermark = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The heading shown: the new or edit caption followed by the item name.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property Heading As String
        Get
            ' Trim removes the joining space when either part is empty. For example, Caption_New
            ' "New" with ItemName "" gives "New", not "New ".
            Return (If(_IsNew, _Caption_New, _Caption_Edit) & " " & _ItemName).Trim
        End Get
    End Property

    Protected Overridable Sub ResetFields()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        If _Watermark IsNot Nothing Then
            ' The watermark is drawn at its natural size in the bottom-right corner, first, so the
            ' image and heading paint over it.
            e.Graphics.DrawImage(_Watermark, Width - _Watermark.Width, Height - _Watermark.Height, _Watermark.Width, _Watermark.Height)
        End If
        Dim Img As Image = If(_IsNew, _Image_New, _Image_Edit)
        Dim TextLeft As Integer = 4
        If Img IsNot Nothing Then
            ' The image is scaled to 16x16 at (4,4), and the heading then starts at x 24 instead
            ' of 4.
            e.Graphics.DrawImage(Img, 4, 4, 16, 16)
            TextLeft = 24
        End If
        ' The heading uses the control's font family at 10 points bold rather than CaptionFont,
        ' with CaptionForeColor. The font is disposed after drawing.
        Using HeadFont As New Font(Font.FontFamily, 10, FontStyle.Bold)
            TextRenderer.DrawText(e.Graphics, Heading, HeadFont, New Point(TextLeft, 4), CaptionForeColor)
        End Using
    End Sub

    Protected Overrides Sub OnDoubleClick(e As EventArgs)
        MyBase.OnDoubleClick(e)
        If Not AllowCollapse Then Return
        ' A double click on a banner taller than the heading folds it and remembers its height;
        ' the next double click restores it. For example, 80 folds to 24, then returns to 80.
        If Height > HeadingHeight Then
            _ExpandedHeight = Height
            Height = HeadingHeight
        ElseIf _ExpandedHeight > 0 Then
            Height = _ExpandedHeight
        End If
    End Sub

End Class

''' <summary>
''' Editor banner with three caption/value rows under the heading.
''' </summary>
Public Class BannerForEditorNew
    Inherits BannerForEditor

    Public Sub New()
        ' The three fields are created with 24, 38 and 52, which start at HeadingHeight and step
        ' by 14.
        BannerField1 = New BannerField(Me, 24)
        BannerField2 = New BannerField(Me, 38)
        BannerField3 = New BannerField(Me, 52)
    End Sub

    ''' <summary>
    ''' Content serialization makes the designer save each field's settings into the existing
    ''' read-only objects instead of trying to assign new ones.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property BannerField1 As BannerField
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property BannerField2 As BannerField
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property BannerField3 As BannerField

    ''' <summary>
    ''' Fields marked ResetOnNew go back to their default value when the banner turns to a new item.
    ''' </summary>
    Protected Overrides Sub ResetFields()
        ' Called from the IsNew setter when it is set True. The Nothing test skips any field that
        ' has not been created yet. Each field marked ResetOnNew gets the value "-1".
        For Each Fld In {BannerField1, BannerField2, BannerField3}
            If Fld IsNot Nothing AndAlso Fld.ResetOnNew Then Fld.Value = "-1"
        Next
    End Sub

End Class
