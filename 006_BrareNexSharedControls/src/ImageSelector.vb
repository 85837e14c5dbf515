' A Windows Forms control that holds one image and lets the user load it from a file dialog or the
' clipboard, clear it, view it in a separate window, copy it, or save it to disk. Every change
' goes through the SelectedImage setter, which refreshes the main button's caption and icon
' through UpdateText. User actions then call RaiseChangedEvent, which sets HasChanged and raises
' SelectedImageChanged with the action. SetSelectedImage, for loads from code, clears HasChanged
' instead. ReadOnly disables only browse, paste and delete, so viewing, copying and exporting
' still work.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports BrareNex.Libraries

<DefaultEvent("SelectedImageChanged")> Public Class ImageSelector
#Region "DECLARATIONS AND PROPERTIES"
    ''' <summary>
    ''' Code marks loads through SetSelectedImage; the other values mark the user action that
    ''' changed the image.
    ''' </summary>
    Public Enum ImageChangeMethodEnum As Byte
        Code
        Browsed
        Pasted
        Deleted
    End Enum

    Public Event SelectedImageChanged(ByVal sender As Object, ByVal e As ImageSelectorEventArgs)
    ''' <summary>
    ''' Lower-case and without a leading dot, because paste compares each lower-cased file name
    ''' against "." followed by these entries; a new format needs its bare extension added here.
    ''' </summary>
    Private ValidExtensions As String() = New String() {"gif", "tif", "tiff", "jpg", "jpeg", "bmp", "png"}
    Private Const DefaultOpenFilter As String = "Recommended Image Files|*.png;*.jpg;*.jpeg;*.gif|Other image files|*.tif;*.bmp;*.tiff"
    Private Const DefaultSaveFilter As String = "Portable Network Image (png)|*.png|JPEG Image (jpg)|*.jpg|Bitmap (bmp)|*.bmp|TIFF Image (tif)|*.tif"

    ''' <summary>
    ''' Set to True only by RaiseChangedEvent and back to False only by SetSelectedImage.
    ''' </summary>
    Private _HasChanged As Boolean = False

    Private _ItemName As String = "Image"

    Private _ReadOnly As Boolean = False

    Private _SelectedImage As System.Drawing.Image = Nothing

    Public Class ImageSelectorEventArgs
        Inherits EventArgs
        Public Property Method As ImageChangeMethodEnum = ImageChangeMethodEnum.Code
        Public Property NewImage As System.Drawing.Image = Nothing

        Public Sub New(ByVal mMethod As ImageChangeMethodEnum, ByVal mImage As System.Drawing.Image)
            MyBase.New()
            Method = mMethod
            NewImage = mImage
        End Sub
    End Class
#End Region
#Region "PROPERTIES"
    ''' <summary>
    ''' The getter reports only Enabled, while the setter both disables and hides the item.
    ''' </summary>
    <DefaultValue(True)> Public Property Show_ViewImage As Boolean
        Get
            Return biViewImage.Enabled
        End Get
        Set(ByVal value As Boolean)
            biViewImage.Enabled = value
            biViewImage.Visible = value
        End Set
    End Property

    <DefaultValue("Image")> Public Property ItemName As String
        Get
            Return _ItemName
        End Get
        Set(ByVal value As String)
            _ItemName = value
            UpdateText()
        End Set
    End Property

    <DefaultValue(False)> Public Property [ReadOnly] As Boolean
        Get
            Return _ReadOnly
        End Get
        Set(ByVal value As Boolean)
            _ReadOnly = value
            biBrowse.Enabled = Not _ReadOnly
            biPaste.Enabled = Not _ReadOnly
            biDelete.Enabled = Not _ReadOnly
        End Set
    End Property

    ''' <summary>
    ''' Assigning this only stores the image and refreshes the caption; it raises no event and
    ''' leaves HasChanged untouched.
    ''' </summary>
    Public Property SelectedImage As System.Drawing.Image
        Set(ByVal value As Drawing.Image)
            _SelectedImage = value
            UpdateText()
        End Set
        Get
            Return _SelectedImage
        End Get
    End Property

    <DefaultValue(False)> Public Property ViewImageInModelDialog As Boolean = False


    Public ReadOnly Property HasChanged As Boolean
        Get
            Return _HasChanged
        End Get
    End Property
#End Region
#Region "METHODS"
    ''' <summary>
    ''' The flag is cleared after the setter runs and the event carries Code, so handlers can tell a
    ''' programmatic load from a user edit.
    ''' </summary>
    Public Sub SetSelectedImage(ByVal Img As Drawing.Image)
        SelectedImage = Img
        _HasChanged = False
        RaiseEvent SelectedImageChanged(Me, New ImageSelectorEventArgs(ImageChangeMethodEnum.Code, SelectedImage))
    End Sub

    ''' <summary>
    ''' With ItemName "Logo" and no image, the caption becomes "Logo" plus three spaces and the
    ''' grey-font markup around "Not Loaded", with the denied icon. Any non-null image gives
    ''' "Loaded" and the OK icon.
    ''' </summary>
    Private Sub UpdateText()
        Dim Txt As String = "Loaded"
        Dim Img As Drawing.Image = Images.Ok(16)
        If (_SelectedImage Is Nothing) Then
            Txt = "Not Loaded"
            Img = Images.Denied_16()
        End If
        Me.btnMain.Text = Me.ItemName & CommonMod_Text.FormatStr("   <font color=""gray"">{0}</font>", Txt)
        Me.btnMain.Image = Img
    End Sub

    ''' <summary>
    ''' The flag is set before raising, so handlers already read HasChanged as True.
    ''' </summary>
    Private Sub RaiseChangedEvent(ByVal Reason As ImageChangeMethodEnum)
        _HasChanged = True
        RaiseEvent SelectedImageChanged(Me, New ImageSelectorEventArgs(Reason, SelectedImage))
    End Sub
#End Region
#Region "EVENT HANDLERS"
    Public Sub New()
        InitializeComponent()
        Me.biBrowse.Image = Images.Browse(16)
        Me.biCopy.Image = Images.Copy(16)
        Me.biDelete.Image = Images.Delete(16)
        Me.biExport.Image = Images.Apply(16)
        Me.biPaste.Image = Images.Paste(16)
        Me.biViewImage.Image = Images.Preview(16)
    End Sub

    Private Sub biBrowse_Click(sender As Object, e As System.EventArgs) Handles biBrowse.Click
        Try
            ' A file that is not a readable image makes FromFile throw; the catch shows the error,
            ' and SelectedImage keeps its previous value.
            Dim ofd As New OpenFileDialog With {.Title = "Browse for " & Me.ItemName, .Filter = DefaultOpenFilter}
            If (ofd.ShowDialog() = DialogResult.OK) Then
                SelectedImage = Drawing.Image.FromFile(ofd.FileName)
                RaiseChangedEvent(ImageChangeMethodEnum.Browsed)
            End If
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Browsing for Image", Nothing)
        End Try
    End Sub

    Private Sub biPaste_Click(sender As Object, e As System.EventArgs) Handles biPaste.Click
        Try
            If My.Computer.Clipboard.ContainsImage Then
                SelectedImage = My.Computer.Clipboard.GetImage
                RaiseChangedEvent(ImageChangeMethodEnum.Pasted)
            ElseIf My.Computer.Clipboard.ContainsFileDropList Then
                Dim Lst As System.Collections.Specialized.StringCollection = My.Computer.Clipboard.GetFileDropList
                ' Files are checked in list order, each against every extension. With
                ' {"notes.txt", "A.PNG "}, the first never matches; the second lower-cases and
                ' trims to "a.png", matches "png", and is loaded from its original, untrimmed
                ' path.
                For Ix As Integer = 0 To Lst.Count - 1
                    For Ix2 As Integer = 0 To ValidExtensions.GetUpperBound(0)
                        If (Lst.Item(Ix).ToLower.Trim.EndsWith("." & ValidExtensions(Ix2))) Then
                            SelectedImage = Drawing.Image.FromFile(Lst.Item(Ix))
                            RaiseChangedEvent(ImageChangeMethodEnum.Pasted)
                            ' This leaves the handler, so only the first matching file in the
                            ' drop list is loaded, raises the event and stays selected.
                            Exit Sub
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Pasting Image", Nothing)
        End Try
    End Sub

    Private Sub biDelete_Click(sender As Object, e As System.EventArgs) Handles biDelete.Click
        SelectedImage = Nothing
        RaiseChangedEvent(ImageChangeMethodEnum.Deleted)
    End Sub

    Private Sub biViewImage_Click(sender As Object, e As System.EventArgs) Handles biViewImage.Click
        Dim ImgF As Form = Nothing
        ' With no image there is nothing to display, so no window is created.
        If (SelectedImage Is Nothing) Then Exit Sub
        Try
            ' An auto-sizing PictureBox inside a GrowAndShrink, auto-sized form makes the window
            ' fit the image's own size.
            Dim PB As New PictureBox With {.SizeMode = PictureBoxSizeMode.AutoSize, .Location = New Point(0, 0), .Image = SelectedImage}
            ImgF = New Form
            ImgF.Controls.Add(PB)
            ImgF.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink
            ImgF.AutoSize = True
            ' A modal window is disposed once it closes; a modeless one is only shown and left
            ' open on its own.
            If (Me.ViewImageInModelDialog) Then
                ImgF.ShowDialog()
                ImgF.Dispose()
            Else
                ImgF.Show()
            End If
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Viewing Image", Nothing)
        Finally
            ' This clears only the local variable; a modeless window stays open.
            ImgF = Nothing
        End Try
    End Sub

    Private Sub biCopy_Click(sender As Object, e As System.EventArgs) Handles biCopy.Click
        Try
            ' With no image, copying silently does nothing.
            If (SelectedImage IsNot Nothing) Then My.Computer.Clipboard.SetImage(SelectedImage)
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Copying Image", Nothing)
        End Try
    End Sub

    Private Sub biExport_Click(sender As Object, e As System.EventArgs) Handles biExport.Click
        If (SelectedImage Is Nothing) Then Exit Sub
        Try
            With New SaveFileDialog()
                .Title = CommonMod_Text.FormatStr("Export {0} To", ItemName)
                .Filter = ImageSelector.DefaultSaveFilter
                .AddExtension = True
                ' The save format comes from Common.GetImageFormat applied to the chosen file
                ' name. AddExtension lets the dialog append an extension when the user types none.
                If (.ShowDialog() = DialogResult.OK) Then SelectedImage.Save(.FileName, Common.GetImageFormat(.FileName))
            End With
        Catch ex As Exception
            ErrorBox.Show(ex, "Error Exporting Image", Nothing)
        End Try
    End Sub
#End Region
End Class
