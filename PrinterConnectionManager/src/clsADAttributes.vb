' Offers the entries of ADAttributeList as suggested strings in a property grid drop-down. Because
' the list is not exclusive, text typed outside it is still accepted.
Imports System.ComponentModel

Public Class clsADAttributes
    Inherits StringConverter

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Return New StandardValuesCollection(ADAttributeList)
    End Function

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function


    Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
        Return False
    End Function

End Class
