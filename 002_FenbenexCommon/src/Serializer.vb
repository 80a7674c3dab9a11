' Converts between XML text and objects with XmlSerializer, and writes a DataTable to XML with its
' schema. The single-object and list readers return Nothing for blank input and dispose their
' StringReader whether or not deserialization throws. The element-based reader turns each child
' element back into a string and passes it through the single-object reader.
Imports System.IO
Imports System.Xml.Linq
Imports System.Xml.Serialization

Public NotInheritable Class Serializer

    Private Sub New()
    End Sub
    Public Shared Function Deserialize(Of T As {Class, New})(ByVal sXMLData As String) As T
        If (String.IsNullOrWhiteSpace(sXMLData)) Then
            Return Nothing
        End If

        Dim oSerializer As XmlSerializer = New XmlSerializer(GetType(T))
        Dim oTextReader As StringReader = Nothing

        Try
            oTextReader = New StringReader(sXMLData)
            Return DirectCast(oSerializer.Deserialize(oTextReader), T)

        Finally
            If Not oTextReader Is Nothing Then oTextReader.Dispose()
        End Try
    End Function

    Public Shared Function DeserializeList(Of T As {Class, New})(ByVal oXMLElements As IEnumerable(Of XElement)) As List(Of T)
        Dim oList As List(Of T) = New List(Of T)

        ' Elements returns the child elements of every supplied element, so passing a parent
        ' element yields one T per child.
        For Each oElement As XElement In oXMLElements.Elements
            oList.Add(Deserialize(Of T)(oElement.ToString()))
        Next

        Return oList
    End Function

    Public Shared Function DeserializeList(Of T As {Class, New})(ByVal sXMLData As String) As List(Of T)
        If (String.IsNullOrWhiteSpace(sXMLData)) Then
            Return Nothing
        End If

        ' Remove all UTF preambles because they might be in the string.
        Dim sPreamble As String = System.Text.Encoding.UTF8.GetString(System.Text.Encoding.UTF8.GetPreamble())
        ' A byte-order mark decoded into the string would sit in front of the root element; only
        ' one leading mark is removed.
        If (sXMLData.StartsWith(sPreamble, StringComparison.Ordinal)) Then
            sXMLData = sXMLData.Remove(0, sPreamble.Length)
        End If

        ' Proceed with reading the string
        Dim oSerializer As XmlSerializer = New XmlSerializer(GetType(List(Of T)))
        Dim oTextReader As StringReader = Nothing

        Try
            oTextReader = New StringReader(sXMLData)
            Return DirectCast(oSerializer.Deserialize(oTextReader), List(Of T))

        Finally
            If Not oTextReader Is Nothing Then oTextReader.Dispose()
        End Try
    End Function

    Public Shared Function SerializeDataTable(dtData As DataTable) As String

        Dim sXMLData As String = ""

        If dtData Is Nothing Then
            Return sXMLData
        Else
            If String.IsNullOrWhiteSpace(dtData.TableName) Then
                ' WriteXml needs a table name to name the row elements, so a blank name is
                ' replaced on the caller's own table before writing.
                dtData.TableName = "Lookup"
            End If
            Using oTextWriter As New StringWriter
                ' WriteSchema puts the table schema ahead of the rows, so column types can be
                ' restored when the XML is read back.
                dtData.WriteXml(oTextWriter, XmlWriteMode.WriteSchema)
                sXMLData = oTextWriter.ToString()
            End Using
            Return sXMLData
        End If

    End Function


End Class
