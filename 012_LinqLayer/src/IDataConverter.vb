''' <summary>
''' Two-way conversion between T1 and T2, with ConvertBack mapping in the opposite direction to
''' ConvertTo.
''' </summary>
Public Interface IDataConverter(Of T1, T2)
    Function ConvertTo(FromItem As T1) As T2
    Function ConvertBack(FromItem As T2) As T1
End Interface
