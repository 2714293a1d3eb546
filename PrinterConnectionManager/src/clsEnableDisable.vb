' Limits a string property in a property grid to the choices Disabled and Enabled. The standard
' values come from SHList and are exclusive, so the grid accepts no other text.
Imports System.ComponentModel

Public Class clsEnableDisable : Inherits StringConverter

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Return New StandardValuesCollection(SHList)
    End Function

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValuesExclusive(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' A new Collection is built on each call, and the order of adds is the order shown in the
    ''' drop-down.
    ''' </summary>
    Private Function SHList() As IList
        Dim SH As New Collection

        With SH
            .Add("Disabled")
            .Add("Enabled")
        End With

        Return SH
    End Function

End Class
