''' <summary>
''' Turns each row of a DataTable into a new instance of T by matching column names to public
''' property names, ignoring case. ToObjectList walks the rows in order and passes each one to
''' ObjectMapper. ObjectMapper builds a property lookup for that row. For each matching column it
''' then either puts in a default for DBNull or converts the cell to the property's type. Columns
''' with no matching property, and properties with no column, are left alone, and T must have a
''' public parameterless constructor because Activator.CreateInstance creates it.
''' </summary>
Public Module DatatableExtensions
    ''' <summary>
    ''' The result keeps the order of dtData.Rows, and a table with no rows gives an empty list.
    ''' </summary>
    Public Function ToObjectList(Of T)(ByVal dtData As DataTable) As List(Of T)
        If dtData Is Nothing Then
            Throw New ArgumentNullException("dtData")
        End If

        Dim objListToFill As New List(Of T)()

        For Each row As DataRow In dtData.Rows
            Dim obj As T = ObjectMapper(Of T)(row)
            objListToFill.Add(obj)
        Next

        Return objListToFill
    End Function

    ''' <summary>
    ''' The property dictionary is rebuilt by reflection on every call, so the work grows with rows
    ''' times properties.
    ''' </summary>
    Private Function ObjectMapper(Of T)(ByVal row As DataRow) As T
        Dim obj As T = Activator.CreateInstance(Of T)()
        ' Lookups ignore case, so column "customerid" fills property CustomerId, and two
        ' properties whose names differ only by case make Add throw ArgumentException.
        Dim propDictionary As New Dictionary(Of String, Reflection.PropertyInfo)(StringComparer.InvariantCultureIgnoreCase)
        Dim strType As String = ""

        For Each pi As Reflection.PropertyInfo In obj.[GetType]().GetProperties()
            propDictionary.Add(pi.Name, pi)
        Next

        For Each col As DataColumn In row.Table.Columns
            Dim tbColumnName As String = col.ColumnName

            If propDictionary.ContainsKey(tbColumnName) Then
                Dim pi As Reflection.PropertyInfo = propDictionary(tbColumnName)
                strType = "System.String"
                ' strType holds the unwrapped type name, so Integer? and Integer both give
                ' "System.Int32", and the DBNull defaults and the Byte branch use it.
                If (System.Nullable.GetUnderlyingType(pi.PropertyType) Is Nothing) Then
                    strType = pi.PropertyType.UnderlyingSystemType.ToString
                Else
                    strType = System.Nullable.GetUnderlyingType(pi.PropertyType).ToString
                End If

                ' For a null cell a String gets "", a Decimal 0D, a Boolean False and a DateTime 1
                ' January 1753, while types with no assignment below, such as Guid, keep their
                ' constructed value.
                If IsDBNull(row(col.ColumnName)) Then
                    Select Case strType
                        Case "System.String"
                            pi.SetValue(obj, "", Nothing)
                            Exit Select
                        Case "System.Int16"
                        Case "System.Int32"
                        Case "System.Int64"
                        Case "System.Double"
                        Case "System.Decimal"
                            pi.SetValue(obj, 0D, Nothing)
                            Exit Select
                        Case "System.Boolean"
                            pi.SetValue(obj, False, Nothing)
                            Exit Select
                        Case "System.DateTime"
                            pi.SetValue(obj, #1/1/1753#, Nothing)

                            Exit Select
                        Case "System.Guid"

                        Case Else

                    End Select
                Else
                    Dim cellValue As [Object] = row(col.ColumnName)
                    ' A nullable property never equals its column type (Integer? against Integer),
                    ' so it takes the conversion path.
                    If pi.PropertyType = col.DataType Then
                        pi.SetValue(obj, cellValue, Nothing)
                    Else
                        ' A Guid column going into a String property is stored as its text form.
                        If pi.PropertyType = System.Type.GetType("System.String") AndAlso col.DataType = System.Type.GetType("System.Guid") Then
                            pi.SetValue(obj, cellValue.ToString, Nothing)
                        ElseIf pi.PropertyType = System.Type.GetType("System.Byte[]") AndAlso col.DataType = System.Type.GetType("System.String") Then
                            pi.SetValue(obj, Convert.FromBase64String(cellValue), Nothing)
                        ElseIf (col.DataType = System.Type.GetType("System.Byte")) Then
                            If (strType = "System.Boolean") Then
                                cellValue = Convert.ChangeType(cellValue, System.Type.GetType("System.Boolean"))
                            ElseIf (strType = "System.Int16") Then
                                cellValue = Convert.ChangeType(cellValue, System.Type.GetType("System.Int16"))
                            ElseIf (strType <> "System.String" AndAlso strType <> "System.Object") Then
                                cellValue = Convert.ChangeType(cellValue, If(System.Nullable.GetUnderlyingType(pi.PropertyType), pi.PropertyType))
                            Else
                                cellValue = Convert.ChangeType(cellValue, System.Type.GetType("System.String"))
                            End If
                            pi.SetValue(obj, cellValue, Nothing)
                        Else
                            ' Converts to the property's type, or to its non-nullable type, so an
                            ' Int32 value 5 going into a Long? property becomes Long 5, and an
                            ' impossible conversion throws out of ToObjectList.
                            If (System.Nullable.GetUnderlyingType(pi.PropertyType) Is Nothing) Then
                                cellValue = Convert.ChangeType(cellValue, pi.PropertyType)
                            Else
                                cellValue = Convert.ChangeType(cellValue, System.Nullable.GetUnderlyingType(pi.PropertyType))
                            End If
                            pi.SetValue(obj, cellValue, Nothing)
                        End If
                    End If
                End If
            End If
        Next

        ' The object is returned even when no column matched any property.
        Return obj
    End Function

End Module
