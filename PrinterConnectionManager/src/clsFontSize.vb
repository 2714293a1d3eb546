' Offers the font sizes 8.25, 9, 10, 11 and 12 as a fixed drop-down for a string property in a
' property grid. The values stay strings, and the exclusive flag rejects any typed size outside
' the list.
Imports System.ComponentModel

Public Class clsFontSize : Inherits StringConverter

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Return New StandardValuesCollection(fList)
    End Function

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Being Public, this can also be called from outside the converter. Each call builds a fresh
    ''' Collection.
    ''' </summary>
    Public Function fList() As IList

        Dim f As New Collection

        With f
            .Add("8.25")
            .Add("9")
            .Add("10")
            .Add("11")
            .Add("12")
        End With

        Return f
    End Function

End Class
