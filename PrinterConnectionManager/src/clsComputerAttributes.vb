' Offers the entries of ADComputerAttributeList as suggested strings in a property grid drop-down.
' Because the list is not exclusive, the user can still type an attribute name that is not in it.
Imports System.ComponentModel

Public Class clsComputerAttributes
    Inherits StringConverter

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Return New StandardValuesCollection(ADComputerAttributeList)
    End Function

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function


    Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
        Return False
    End Function

End Class
