' Stand-in for WPF's PresentationCore (not WPF), written from the ALVINEX add-in's calls: only the image types
' that Revit's RibbonButton.LargeImage and the add-in use. A BitmapImage only remembers its source; nothing is decoded.
Namespace System.Windows.Media
    Public MustInherit Class ImageSource
    End Class
End Namespace

Namespace System.Windows.Media.Imaging
    Public Class BitmapImage
        Inherits System.Windows.Media.ImageSource

        Public Sub New(uriSource As Uri)
            Me.UriSource = uriSource
        End Sub

        Public Property UriSource As Uri
    End Class
End Namespace
