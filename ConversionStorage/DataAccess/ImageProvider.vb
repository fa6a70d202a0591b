' Writes image records (path, file name, page number and type per document) to the Images table,
' one INSERT per image. StoreImage goes through a private single-image routine, while StoreImages
' repeats the identical statement inline. Both strings and the parameter builder must therefore
' change together.
Imports ConversionStorage.Domain
Imports System.Collections.Generic
Imports System.Data

Namespace DataAccess
Public Class ImageProvider : Inherits AImageProvider

    Public Sub New(ByVal connectionstring As String)
        MyBase.New(connectionstring)
    End Sub

    Private Sub StoreSingleImage(ByVal image As Image)
        Me.Insert(Of Integer)("INSERT INTO Images (DocID, RelativePath, FileName, PageNumber, ImageTypeID) VALUES (@DocID, @RelativePath, @FileName, @PageNumber, @ImageTypeID)", parameters(image))
    End Sub

    Public Overrides Sub StoreImage(ByVal image As Domain.Image)
        storeSingleImage(image)
    End Sub

    Public Overrides Sub StoreImages(ByVal images As System.Collections.Generic.IEnumerable(Of Domain.Image))
        ' An empty sequence stores nothing. Images are inserted in enumeration order, and a
        ' failing insert stops the loop after the earlier images were already passed to Insert.
        For Each i As Image In images
            Me.Insert(Of Integer)("INSERT INTO Images (DocID, RelativePath, FileName, PageNumber, ImageTypeID) VALUES (@DocID, @RelativePath, @FileName, @PageNumber, @ImageTypeID)", parameters(i))
        Next
    End Sub

    Private Function parameters(ByVal image As Image) As List(Of IDbDataParameter)
        Dim params As New List(Of IDbDataParameter)
        params.Add(New Parameter("@DocID", image.DocID))
        params.Add(New Parameter("@RelativePath", image.RelativePath))
        params.Add(New Parameter("@FileName", image.FileName))
        params.Add(New Parameter("@PageNumber", image.PageNumber))
        params.Add(New Parameter("@ImageTypeID", image.ImageTypeID))
        Return params
    End Function
End Class
End Namespace
