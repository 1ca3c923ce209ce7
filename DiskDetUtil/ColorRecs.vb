''' <summary>
''' Value records pairing a color name with an image, or with a size number and size-multiplier
''' text.
''' </summary>
Public Structure KnownColorRec
    Public Name As String
    ''' <summary>
    ''' Copying the structure copies only this reference, so every copy shares one Image.
    ''' </summary>
    Public Image As Image
End Structure

Public Structure LegImgRec
    Public ColorName As String
    Public SizeNum As Integer
    Public SizeMult As String
End Structure
