''' <summary>
''' Reads and writes single values of Settings.xml. NodePath names nested elements, such as
''' "Settings/Admin/License", and Key the child element under them. The text of the file last read
''' is kept in xmlString until another file is read or xmlString is cleared.
''' </summary>
Module XML
    Private xmlStringFile As String

    Public Function Read_XML_Value(ByVal FileName As String, ByVal NodePath As String, ByVal Key As String, ByVal DefaultValue As String) As String
        Try
            If xmlString Is Nothing Or xmlStringFile <> FileName Then
                xmlString = IO.File.ReadAllText(FileName)
                xmlStringFile = FileName
            End If
            Dim doc As New System.Xml.XmlDocument
            doc.LoadXml(xmlString)
            Dim node As System.Xml.XmlNode = doc.SelectSingleNode(NodePath & "/" & Key)
            If node Is Nothing Then Return DefaultValue
            Return node.InnerText
        Catch ex As Exception
            Return DefaultValue
        End Try
    End Function

    ''' <summary>
    ''' Creates the file and any missing element on the way to Key.
    ''' </summary>
    Public Sub Write_XML_Value(ByVal FileName As String, ByVal NodePath As String, ByVal Key As String, ByVal Value As String)
        Dim doc As New System.Xml.XmlDocument
        'Read as Read_XML_Value reads it: Load would take the name as a URI, which under Mono turns a
        '"\\server\share" name into another file. A missing file is created below.
        Try
            doc.LoadXml(IO.File.ReadAllText(FileName))
        Catch ex As IO.IOException
        End Try
        Dim node As System.Xml.XmlNode = doc
        For Each name As String In (NodePath & "/" & Key).Split("/"c)
            Dim child As System.Xml.XmlNode = node.SelectSingleNode(name)
            If child Is Nothing Then child = node.AppendChild(doc.CreateElement(name))
            node = child
        Next
        node.InnerText = Value
        doc.Save(FileName)
        xmlString = doc.OuterXml
        xmlStringFile = FileName
    End Sub
End Module
