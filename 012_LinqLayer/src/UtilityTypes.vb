''' <summary>
''' The parts of a postal address that GetAddressLine lays out in the country's order.
''' </summary>
Public Structure udtAddressBlock
    Public fldAddress1 As String
    Public fldAddress2 As String
    Public fldAddress3 As String
    Public fldCity As String
    Public fldState As String
    Public fldZip As String
    Public fldCountry As String
End Structure

''' <summary>
''' Cached billing rates, replaced by an empty one when the rates may have changed.
''' </summary>
Public Class BillingRateDictionary
    Inherits Dictionary(Of String, Double)
End Class

''' <summary>
''' Runs once for each item of a list.
''' </summary>
Public Delegate Sub EachSub(Of T)(ByVal item As T)

''' <summary>
''' Copies from a source item to a destination item.
''' </summary>
Public Delegate Sub CopySub(Of TSource, TDestination)(ByVal source As TSource, ByVal destination As TDestination)

''' <summary>
''' Acts on a source id and the destination id it maps to.
''' </summary>
Public Delegate Sub MappedIDSub(Of TSource, TDestination)(ByVal sourceID As TSource, ByVal destinationID As TDestination)
