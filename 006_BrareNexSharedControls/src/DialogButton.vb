' A fixed-size DevComponents button whose caption and icon come from a chosen ButtonType, unless a
' custom Text or Image overrides them. The ButtonType, Text, Image, ImageSize and ButtonMode
' setters each store a private field and then call GenerateDisplay, which rebuilds the base Image
' and Text from those fields. ButtonMode also controls sizing: Standard locks the button at 90x28,
' Tiny locks it at 20x20 and shows only the icon, and Custom lifts the maximum so the button can
' be resized. Inherited layout and appearance members are shadowed, and many are hidden from the
' designer. The shared GetButtonImage and GetButtonText let other controls reuse the type-to-icon
' and type-to-caption mapping.
Imports DevComponents.DotNetBar
Imports System.ComponentModel
Imports System.Windows.Forms
Public Class DialogButton
    Inherits ButtonX

    ''' <summary>
    ''' Some numbers are skipped, such as 9, 14, 19 and 22. A Byte value outside the list falls to
    ''' Case Else in GetButtonImage, which returns Nothing, and GetButtonText prints the number, so
    ''' 9 gives "&amp;9".
    ''' </summary>
    Public Enum ButtonTypeEnum As Byte
        None = 0
        Ok = 1
        Cancel = 2
        Save = 3
        Execute = 4
        Help = 5
        Browse = 6
        Close = 7
        Refresh = 8
        NewItem = 10
        Add = 11
        Edit = 12
        Open = 13
        Delete = 15
        Print = 16
        ExportExcel = 17
        Remove = 18
        Arrow_Back = 20
        Arrow_Next = 21
        MoveUp = 25
        MoveDown = 26
        Config = 30
    End Enum

    Public Enum ButtonModeEnum As Byte
        Standard = 0
        Tiny = 1
        Custom = 2
    End Enum

    ''' <summary>
    ''' These fields are the source of truth, and the base Image and Text are only a rendered copy
    ''' of them that GenerateDisplay rebuilds.
    ''' </summary>
    Private _ButtonType As ButtonTypeEnum = ButtonTypeEnum.None
    Private _InnerText As String = ""
    Private _ImageSize As Integer = 16
	Private _CustomImage As Image = Nothing
	''' <summary>
	''' An empty string means "use the caption of the type". Any other value wins over _InnerText
	''' unless the button is in Tiny mode.
	''' </summary>
	Private _CustomText As String = ""
    Private _ButtonMode As ButtonModeEnum = ButtonModeEnum.Standard

    Public Sub New()
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ColorTable = DevComponents.DotNetBar.eButtonColor.Flat
        Me.Style = eDotNetBarStyle.Office2010
        Me.TextAlignment = eButtonTextAlignment.Left
        ' The size is set before the minimum, then the maximum is set equal to the minimum, which
        ' locks the button at 90x28 to match Standard mode.
        Me.Size = New Drawing.Size(90, 28)
        MyBase.MinimumSize = New Drawing.Size(90, 28)
        MyBase.MaximumSize = MyBase.MinimumSize
        Me.Cursor = Cursors.Hand
        Me.Text = ""
        ' Assigning through the property, not the field, runs GenerateDisplay, so the base Text
        ' and Image are filled in before first use.
        Me.ButtonType = ButtonTypeEnum.None
    End Sub

    <DefaultValue(ButtonTypeEnum.None)> _
    Public Shadows Property ButtonType() As ButtonTypeEnum
        Get
            Return _ButtonType
        End Get
        Set(ByVal value As ButtonTypeEnum)
            _ButtonType = value
            ' The type caption is cached here so that GenerateDisplay does not recompute it.
            ' Clearing _CustomText means that setting Text before ButtonType loses the text, so a
            ' custom Text must be set after ButtonType.
            _InnerText = GetButtonText(_ButtonType)
            _CustomText = ""
            Me.GenerateDisplay()
        End Set
    End Property

    ''' <summary>
    ''' Alignment and image position are reset on every rebuild, so a TextAlign or ImageAlign set
    ''' earlier is overwritten by the next change to ButtonType, Text, Image, ImageSize or
    ''' ButtonMode.
    ''' </summary>
    Private Sub GenerateDisplay()
        MyBase.TextAlignment = eButtonTextAlignment.Left
        MyBase.ImagePosition = DevComponents.DotNetBar.eImagePosition.Left
        MyBase.ImageTextSpacing = 0
        MyBase.Image = GetImage()
        ' Tiny mode wins over any custom text. The negative spacing keeps the icon centred in the
        ' 20x20 box when there is no caption.
        If _ButtonMode = ButtonModeEnum.Tiny Then
            MyBase.Text = ""
            MyBase.ImageTextSpacing = -2
        ElseIf _CustomText <> "" Then
            MyBase.Text = _CustomText
        Else
            MyBase.Text = _InnerText
        End If
    End Sub

    Private Function GetImage() As Image
        If _CustomImage IsNot Nothing Then
            Return _CustomImage
        End If
        ' Only used when no custom Image was given. ImageSize is passed along, but for some types
        ' the mapping returns a fixed 16-pixel image.
        Return GetButtonImage(_ButtonType, Me.ImageSize)
    End Function
    ''' <summary>
    ''' Help, Browse, Add, NewItem, Arrow_Back, Arrow_Next, MoveUp, MoveDown and Config return fixed
    ''' 16-pixel images and ignore ImageSize. The other mapped types pass ImageSize through, and
    ''' None or unknown values yield Nothing.
    ''' </summary>
    Public Shared Function GetButtonImage(ByVal ButtonType As ButtonTypeEnum, ByVal ImageSize As Integer) As Image
        Select Case ButtonType
            Case ButtonTypeEnum.Ok
                Return Images.Ok(ImageSize)
            Case ButtonTypeEnum.Cancel
                Return Images.Cancel(ImageSize)
            Case ButtonTypeEnum.Save
                Return Images.Apply(ImageSize)
            Case ButtonTypeEnum.Execute
                Return Images.Execute(ImageSize)
            Case ButtonTypeEnum.Help
                Return Images.Info_16()
            Case ButtonTypeEnum.Browse
                Return Images.Browse_16()
            Case ButtonTypeEnum.Close
                Return Images.ShutDown(ImageSize)
            Case ButtonTypeEnum.Refresh
                Return Images.Refresh(ImageSize)
            Case ButtonTypeEnum.Add
                Return Images.Add_16()
            Case ButtonTypeEnum.NewItem
                Return Images.New_16()
            Case ButtonTypeEnum.Edit
                Return Images.Edit(ImageSize)
            Case ButtonTypeEnum.Open
                Return Images.Open(ImageSize)
            Case ButtonTypeEnum.Delete
                Return Images.Delete(ImageSize)
            Case ButtonTypeEnum.Remove
                Return Images.Remove(ImageSize)
            Case ButtonTypeEnum.Print
                Return Images.Print(ImageSize)
            Case ButtonTypeEnum.ExportExcel
                Return Images.Excel(ImageSize)
            Case ButtonTypeEnum.Arrow_Back
                Return Images.Arrow_Back_16()
            Case ButtonTypeEnum.Arrow_Next
                Return Images.Arrow_Next_16()
            Case ButtonTypeEnum.MoveDown
                Return Images.MoveDown_16()
            Case ButtonTypeEnum.MoveUp
                Return Images.MoveUp_16()
            Case ButtonTypeEnum.Config
                Return Images.Config_16()
            Case Else
                Return Nothing
        End Select
    End Function

    Public Shared Function GetButtonText(ByVal ButtonType As ButtonTypeEnum) As String
        ' The default caption is the enum name with a leading ampersand, which Windows Forms
        ' treats as the access key, so Save gives "&Save" with S underlined. Names that read
        ' poorly are replaced below; for example, MoveUp gives "Move &Up", which puts the access
        ' key on U.
        Dim tmpText As String = "&" & ButtonType.ToString
        Select Case ButtonType
            Case ButtonTypeEnum.ExportExcel
                tmpText = "&Export"
            Case ButtonTypeEnum.Arrow_Next
                tmpText = "&Next"
            Case ButtonTypeEnum.Arrow_Back
                tmpText = "&Back"
            Case ButtonTypeEnum.MoveDown
                tmpText = "Move &Down"
            Case ButtonTypeEnum.MoveUp
                tmpText = "Move &Up"
        End Select
        Return tmpText
    End Function

    <DefaultValue(16)> _
    Public Property ImageSize() As Integer
        Get
            Return _ImageSize
        End Get
        Set(ByVal value As Integer)
            _ImageSize = value
            ' A rebuild is needed because the image is fetched at the new size. It has no visible
            ' effect when a custom Image is set or when the type maps to a fixed 16-pixel image.
            GenerateDisplay()
        End Set
    End Property

    ''' <summary>
    ''' Getting this property returns only the custom image, not the one shown. It is Nothing when
    ''' the type icon is used, and DisplayedImage gives the rendered one.
    ''' </summary>
    Public Shadows Property Image() As Image
        Get
            Return _CustomImage
        End Get
        Set(ByVal value As Image)
            _CustomImage = value
            GenerateDisplay()
        End Set
    End Property

    Public ReadOnly Property DisplayedImage() As Image
        Get
            Return MyBase.Image
        End Get
    End Property

    <DefaultValue("")> _
    Public Shadows Property Text() As String
        Get
            ' Returns only the custom caption, so it is "" while the type caption is shown.
            ' DisplayedText returns what is actually rendered.
            Return _CustomText
        End Get
        Set(ByVal value As String)
            _CustomText = value
            GenerateDisplay()
        End Set
    End Property

    Public ReadOnly Property DisplayedText() As String
        Get
            Return MyBase.Text
        End Get
    End Property

    <DefaultValue(False)> _
    Public Property AllowResize() As Boolean
        Get
            ' Custom mode and resizing are the same thing, so this is only a view over ButtonMode.
            Return (_ButtonMode = ButtonModeEnum.Custom)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                ButtonMode = ButtonModeEnum.Custom
            Else
                ' False only leaves Custom, going back to Standard. A Tiny button stays Tiny when
                ' AllowResize is set to False.
                If _ButtonMode = ButtonModeEnum.Custom Then ButtonMode = ButtonModeEnum.Standard
            End If
        End Set
    End Property

    <DefaultValue(ButtonModeEnum.Standard)> _
    Public Property ButtonMode() As ButtonModeEnum
        Get
            Return _ButtonMode
        End Get
        Set(ByVal value As ButtonModeEnum)
            _ButtonMode = value
            If _ButtonMode = ButtonModeEnum.Custom Then
                ' An empty Size means no maximum in Windows Forms. MinimumSize keeps the value
                ' from the previous mode, so a Custom button cannot shrink below 90x28, or below
                ' 20x20 if it was Tiny.
                MyBase.MaximumSize = New Drawing.Size
            Else
                If _ButtonMode = ButtonModeEnum.Standard Then
                    MyBase.MinimumSize = New Drawing.Size(90, 28)
                ElseIf _ButtonMode = ButtonModeEnum.Tiny Then
                    MyBase.MinimumSize = New Drawing.Size(20, 20)
                End If
                ' The button is snapped to the new minimum before the maximum is pinned to it, so
                ' Standard and Tiny always end up with a fixed size.
                Me.Size = MyBase.MinimumSize
                MyBase.MaximumSize = MyBase.MinimumSize
            End If
            GenerateDisplay()
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property TextAlign() As System.Drawing.ContentAlignment
        Get
            ' The getter maps back only to Middle positions, so setting TopLeft and reading the
            ' value back gives MiddleLeft.
            Select Case MyBase.TextAlignment
                Case DevComponents.DotNetBar.eButtonTextAlignment.Left
                    Return Drawing.ContentAlignment.MiddleLeft
                Case DevComponents.DotNetBar.eButtonTextAlignment.Right
                    Return Drawing.ContentAlignment.MiddleRight
                Case Else
                    Return Drawing.ContentAlignment.MiddleCenter
            End Select
        End Get
        Set(ByVal value As System.Drawing.ContentAlignment)
            Select Case value
                Case ContentAlignment.TopLeft, ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft
                    ' This writes through the shadowed TextAlignment, which stores it on the base
                    ' class.
                    Me.TextAlignment = eButtonTextAlignment.Left
                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                    Me.TextAlignment = eButtonTextAlignment.Right
                Case Else
                    Me.TextAlignment = eButtonTextAlignment.Center
            End Select
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property ImageAlign() As System.Drawing.ContentAlignment
        Get
            Select Case MyBase.ImagePosition
                Case DevComponents.DotNetBar.eImagePosition.Right
                    Return Drawing.ContentAlignment.MiddleRight
                Case DevComponents.DotNetBar.eImagePosition.Top
                    Return Drawing.ContentAlignment.TopCenter
                Case DevComponents.DotNetBar.eImagePosition.Bottom
                    Return Drawing.ContentAlignment.BottomCenter
                Case Else
                    Return Drawing.ContentAlignment.MiddleLeft
            End Select
        End Get
        Set(ByVal value As System.Drawing.ContentAlignment)
            ' MiddleCenter has no case here, so assigning it leaves ImagePosition unchanged.
            Select Case value
                Case ContentAlignment.TopLeft, ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft
                    MyBase.ImagePosition = DevComponents.DotNetBar.eImagePosition.Left
                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                    MyBase.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
                Case ContentAlignment.TopCenter
                    MyBase.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
                Case ContentAlignment.BottomCenter
                    MyBase.ImagePosition = DevComponents.DotNetBar.eImagePosition.Bottom
            End Select
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property MinimumSize() As System.Drawing.Size
        Get
            Return MyBase.MinimumSize
        End Get
        Set(ByVal value As System.Drawing.Size)
            MyBase.MinimumSize = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property MaximumSize() As System.Drawing.Size
        Get
            Return MyBase.MaximumSize
        End Get
        Set(ByVal value As System.Drawing.Size)
            MyBase.MaximumSize = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property TextImageRelation() As TextImageRelation
        Get
            ' Always reports ImageBeforeText, and any value assigned is discarded, since the image
            ' position is driven by GenerateDisplay instead.
            Return System.Windows.Forms.TextImageRelation.ImageBeforeText
        End Get
        Set(ByVal value As TextImageRelation)
        End Set
    End Property

    <DefaultValue(DevComponents.DotNetBar.eButtonTextAlignment.Left)> _
    Public Shadows Property TextAlignment() As DevComponents.DotNetBar.eButtonTextAlignment
        Get
            Return MyBase.TextAlignment
        End Get
        Set(ByVal value As DevComponents.DotNetBar.eButtonTextAlignment)
            MyBase.TextAlignment = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Cursor() As Cursor
        Get
            Return MyBase.Cursor
        End Get
        Set(ByVal value As Cursor)
            MyBase.Cursor = value
        End Set
    End Property

    <DefaultValue(eDotNetBarStyle.Office2010)> _
    Public Overrides Property Style() As DevComponents.DotNetBar.eDotNetBarStyle
        Get
            Return MyBase.Style
        End Get
        Set(ByVal value As DevComponents.DotNetBar.eDotNetBarStyle)
            MyBase.Style = value
        End Set
    End Property

    <DefaultValue(System.Windows.Forms.AccessibleRole.PushButton)> _
     Public Shadows Property AccessibleRole() As System.Windows.Forms.AccessibleRole
        Get
            Return MyBase.AccessibleRole
        End Get
        Set(ByVal value As System.Windows.Forms.AccessibleRole)
            MyBase.AccessibleRole = value
        End Set
    End Property

    <DefaultValue(DevComponents.DotNetBar.eButtonColor.Flat)> _
    Public Shadows Property ColorTable() As DevComponents.DotNetBar.eButtonColor
        Get
            Return MyBase.ColorTable
        End Get
        Set(ByVal value As DevComponents.DotNetBar.eButtonColor)
            MyBase.ColorTable = value
        End Set
    End Property

    'hide this .net2 only property
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
     Public Shadows Property Office2007ColorScheme As Object = Nothing

    'hide this .net2 only property
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property UseVisualStyleBackColor As Boolean = True

End Class
