' Stand-in for the maker's pRoMiSeProgramProperty library: reading the program properties
' (numbered settings of the front-end program), rebuilt from its callers in src/.
' The property list is FrontUtil.clsUtilData.POSProgramPropertyList, a DataTable that the host
' fills with one row per property: columns PropertyID (integer), PropertyValue (integer) and
' PropertyTextValue (text).
Namespace pRoMiSeProgramProperty

    Public Class ProgramPropertyFunction

        ''' <summary>Program property IDs read by name.</summary>
        Public Enum ProgramPropertyType
            AllowToCollectCreditCardDataWhenPayOrder
        End Enum

        ''' <summary>Program property numbers named by their callers.</summary>
        Public Enum PROGRAM_PROPERTY_ID
            minimumStockOption
        End Enum

        ''' <summary>
        ''' The PropertyValue of property propertyID in the list, or defaultValue when the list
        ''' has no such property or its value is empty.
        ''' </summary>
        Public Shared Function GetProgramPropertyValue(ByVal propertyList As DataTable, ByVal propertyID As Integer,
                                                       ByVal defaultValue As Integer) As Integer
            Dim row As DataRow = FindProperty(propertyList, propertyID, "PropertyValue")
            If row Is Nothing OrElse IsDBNull(row("PropertyValue")) Then Return defaultValue
            Return CInt(row("PropertyValue"))
        End Function

        ''' <summary>
        ''' The PropertyTextValue of property propertyID in the list, or defaultValue when the
        ''' list has no such property or its text is NULL.
        ''' </summary>
        Public Shared Function GetProgramPropertyTextValue(ByVal propertyList As DataTable, ByVal propertyID As Integer,
                                                           Optional ByVal defaultValue As String = "") As String
            Dim row As DataRow = FindProperty(propertyList, propertyID, "PropertyTextValue")
            If row Is Nothing OrElse IsDBNull(row("PropertyTextValue")) Then Return defaultValue
            Return CStr(row("PropertyTextValue"))
        End Function

        Private Shared Function FindProperty(ByVal propertyList As DataTable, ByVal propertyID As Integer, ByVal valueColumn As String) As DataRow
            If propertyList Is Nothing Then Return Nothing
            If Not propertyList.Columns.Contains("PropertyID") OrElse Not propertyList.Columns.Contains(valueColumn) Then Return Nothing
            For Each row As DataRow In propertyList.Rows
                If Not IsDBNull(row("PropertyID")) AndAlso CInt(row("PropertyID")) = propertyID Then Return row
            Next
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' The same readers as a standard module, for files that import the pRoMiSeProgramProperty
    ''' namespace and call them unqualified.
    ''' </summary>
    Public Module ProgramProperty

        Public Function GetProgramPropertyValue(ByVal propertyList As DataTable, ByVal propertyID As Integer,
                                                ByVal defaultValue As Integer) As Integer
            Return ProgramPropertyFunction.GetProgramPropertyValue(propertyList, propertyID, defaultValue)
        End Function

        Public Function GetProgramPropertyTextValue(ByVal propertyList As DataTable, ByVal propertyID As Integer,
                                                    Optional ByVal defaultValue As String = "") As String
            Return ProgramPropertyFunction.GetProgramPropertyTextValue(propertyList, propertyID, defaultValue)
        End Function

    End Module

End Namespace
