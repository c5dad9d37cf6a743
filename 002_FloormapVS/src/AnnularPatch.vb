''' <summary>
''' Holds one shared, serializable set of patch-plate arrays and defect rectangles, grouped in an
''' array of d.
''' </summary>
<Serializable>
Public Class AnnularPatch
    Public Shared AnnularPatches As New AnnularNumber
    <Serializable>
    Public Structure d
        Public PatchPlate As DataStruct.Patch()
    End Structure

    <Serializable>
    Public Structure AnnularNumber
        ''' <summary>
        ''' This array starts as Nothing until it is assigned, so check it before indexing.
        ''' </summary>
        Public Annular_Patch As d()
        Public DefectRectangles As DataStruct.RectangleInformation()
    End Structure

End Class
