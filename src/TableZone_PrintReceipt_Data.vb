''' <summary>
''' Parses a zone property string into per-zone receipt copy counts.
''' TableZoneProperty_Data.SetTableZoneProperty splits the text on "|" and passes the first section
''' to SetListOfNoCopyByTableZone. That method reads comma-separated zone:copies pairs into
''' TableZone_PrintReceiptCopy_Data items.
''' </summary>
Class TableZone_PrintReceiptCopy_Data
    Public ZoneID As Integer
    Public NoCopy As Integer

    Public Shared Function NewPrintCopyByZone(zoneID As Integer, noCopy As Integer) As TableZone_PrintReceiptCopy_Data
        Dim printCopyByZone As New TableZone_PrintReceiptCopy_Data
        printCopyByZone.ZoneID = zoneID
        printCopyByZone.NoCopy = noCopy
        Return printCopyByZone
    End Function

    Public Shared Function SetListOfNoCopyByTableZone(copyByZoneTextValue As String) As List(Of TableZone_PrintReceiptCopy_Data)
        Dim printCopyByZoneList As New List(Of TableZone_PrintReceiptCopy_Data)

        If copyByZoneTextValue = "" Then Return printCopyByZoneList

        Dim copyByZoneArray() As String = Split(copyByZoneTextValue, ",")
        Dim printCopyByZone() As String

        If copyByZoneArray.Length <= 0 Then
            Return printCopyByZoneList
        End If

        Dim i As Integer
        Dim zoneID As Integer
        Dim copy As Integer
        For i = 0 To copyByZoneArray.Length - 1
            ' Each entry is expected as zone:count; for example, "3:2" gives ZoneID 3 and NoCopy
            ' 2. Any parts after a second colon are ignored.
            printCopyByZone = Split(copyByZoneArray(i), ":")

            ' An entry without a colon sets both values to -1, so it is skipped below.
            If printCopyByZone.Length < 2 Then
                zoneID = -1
                copy = -1
            Else
                If IsNumeric(printCopyByZone(0)) Then
                    zoneID = printCopyByZone(0)
                Else
                    zoneID = -1
                End If
                If IsNumeric(printCopyByZone(1)) Then
                    copy = printCopyByZone(1)
                Else
                    copy = -1
                End If
            End If

            ' An entry is kept unless both parts failed. For example, "abc:1" yields ZoneID -1
            ' with NoCopy 1, while "x:y" is skipped.
            If zoneID = -1 And copy = -1 Then
            Else
                printCopyByZoneList.Add(NewPrintCopyByZone(zoneID, copy))
            End If
        Next
        Return printCopyByZoneList
    End Function

End Class


Class TableZoneProperty_Data
    Public Const ZONEPROPERTY_NOCOPYBYZONE As Integer = 0
    Public NoCopyByZoneList As List(Of TableZone_PrintReceiptCopy_Data)

    Public Sub New()
        NoCopyByZoneList = New List(Of TableZone_PrintReceiptCopy_Data)
    End Sub

    Public Shared Function SetTableZoneProperty(zoneTextValue As String) As TableZoneProperty_Data
        Dim zonePropertyData As New TableZoneProperty_Data
        ' Empty text returns an object holding the empty list made by the constructor, so
        ' NoCopyByZoneList is not Nothing.
        If zoneTextValue = "" Then Return zonePropertyData

        Dim zonePropertyArray() As String = Split(zoneTextValue, "|")
        If zonePropertyArray.Length <= 0 Then
            Return zonePropertyData
        End If

        ' Only the section at index ZONEPROPERTY_NOCOPYBYZONE is read, and any later sections are
        ' ignored. For example, "1:2,4:1|other" gives two entries.
        zonePropertyData.NoCopyByZoneList = TableZone_PrintReceiptCopy_Data.SetListOfNoCopyByTableZone(zonePropertyArray(ZONEPROPERTY_NOCOPYBYZONE))
        Return zonePropertyData

    End Function

End Class
