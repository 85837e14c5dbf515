Imports System.Drawing.Imaging

Namespace Global.BrareNex.Common

    ''' <summary>
    ''' Image and text helpers the controls call as Common.X.
    ''' </summary>
    Public Module CommonHelpers

        ''' <summary>
        ''' The icon drawn at Size by Size pixels, taking the icon's own image nearest that size.
        ''' </summary>
        Public Function GetIconImage(ByVal Ico As Icon, ByVal Size As Integer) As Image
            If Ico Is Nothing Then Return Nothing
            Dim Bmp As New Bitmap(Size, Size)
            Using Sized As New Icon(Ico, Size, Size), G As Graphics = Graphics.FromImage(Bmp)
                G.DrawIcon(Sized, New Rectangle(0, 0, Size, Size))
            End Using
            Return Bmp
        End Function

        ''' <summary>
        ''' The image format that a file name's extension stands for; PNG when it names none known.
        ''' </summary>
        Public Function GetImageFormat(ByVal FileName As String) As ImageFormat
            Select Case IO.Path.GetExtension(FileName).ToLower
                Case ".jpg", ".jpeg" : Return ImageFormat.Jpeg
                Case ".bmp" : Return ImageFormat.Bmp
                Case ".gif" : Return ImageFormat.Gif
                Case ".tif", ".tiff" : Return ImageFormat.Tiff
                Case ".ico" : Return ImageFormat.Icon
                Case ".emf" : Return ImageFormat.Emf
                Case ".wmf" : Return ImageFormat.Wmf
                Case Else : Return ImageFormat.Png
            End Select
        End Function

        ''' <summary>
        ''' Plain text as HTML: encoded, with line breaks as &lt;br /&gt;. As a full document the body
        ''' gets BodyStyle.
        ''' </summary>
        Public Function TextToHtml(ByVal Text As String, ByVal BodyStyle As String, ByVal FullDocument As Boolean) As String
            Dim Body As String = System.Web.HttpUtility.HtmlEncode(Text).Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, "<br />")
            If Not FullDocument Then Return Body
            Return "<html><head></head><body style=""" & BodyStyle & """>" & Body & "</body></html>"
        End Function

    End Module

End Namespace

Namespace Global.BrareNex.Libraries

    ''' <summary>
    ''' Value and database helpers the controls call as Libraries.Common.X.
    ''' </summary>
    Public Module Common

        ''' <summary>
        ''' True when both values are equal; Nothing and DBNull count as the same empty value.
        ''' </summary>
        Public Function CompareObject(ByVal Value1 As Object, ByVal Value2 As Object) As Boolean
            Dim Empty1 As Boolean = Value1 Is Nothing OrElse TypeOf Value1 Is DBNull
            Dim Empty2 As Boolean = Value2 Is Nothing OrElse TypeOf Value2 Is DBNull
            If Empty1 OrElse Empty2 Then Return Empty1 = Empty2
            Return Value1.Equals(Value2) OrElse Value1.ToString = Value2.ToString
        End Function

        Public Function SQLRead(ByVal Cmd As SqlClient.SqlCommand, ByVal TableName As String) As DataTable
            Return DataExt.SQLRead(Cmd, TableName)
        End Function

        Public Function SQLRead(ByVal Sql As String, ByVal Cn As SqlClient.SqlConnection) As DataTable
            Return DataExt.SQLRead(New SqlClient.SqlCommand(Sql, Cn), "")
        End Function

    End Module

End Namespace
