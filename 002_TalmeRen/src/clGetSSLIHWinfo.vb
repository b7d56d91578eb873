Imports System.Management
''' <summary>
''' Reads hardware identifiers through WMI queries; each method returns an empty string when no
''' matching device is enumerated.
''' </summary>
Public Class clGetSSLIHWinfo

    Friend Function GetProcessorId() As String
        Dim mo As ManagementObject
        Dim sq As SelectQuery
        Dim moSearch As ManagementObjectSearcher
        Dim strID As String

        strID = String.Empty
        sq = New SelectQuery("Win32_processor")
        moSearch = New ManagementObjectSearcher(sq)

        ' Each match overwrites strID, so on a machine with several processors the last one
        ' enumerated is returned.
        For Each mo In moSearch.Get
            strID = mo("processorId").ToString
        Next
        moSearch.Dispose()

        Return strID
    End Function

    Friend Function GetMACAddress() As String
        'Return a MAC Address on the local computer.
        'This return the MAC address of the first card in the collection that has the "IPEnabled" property set as true.

        Dim objMC As ManagementClass = New ManagementClass("Win32_NetworkAdapterConfiguration") ' Get all network adapters that are "network-enabled". 
        Dim objMOC As ManagementObjectCollection = objMC.GetInstances()
        Dim objMO As ManagementObject
        Dim macAddress As String = String.Empty

        For Each objMO In objMOC
            ' Once a MAC has been captured, later adapters are no longer checked.
            If macAddress.Equals(String.Empty) Then 'only return MAC Address from first card.
                'Check to see if network-enabled is "True"
                If CBool(objMO("IPEnabled")) Then
                    macAddress = objMO("MacAddress").ToString()
                End If
                objMO.Dispose()
            End If
            ' Strips separators, e.g. "00:1A:2B:3C:4D:5E" becomes "001A2B3C4D5E".
            macAddress = macAddress.Replace(":", String.Empty)
        Next
        objMOC.Dispose()
        objMC.Dispose()

        Return macAddress
    End Function
    Friend Function GetHDDSerial() As String
        Dim HDDSerialNumber As String = String.Empty
        Dim HDDModel As String = String.Empty
        Dim HDDID As String = String.Empty
        Dim s As ManagementObjectSearcher = New ManagementObjectSearcher("SELECT * FROM Win32_DiskDrive where  MediaType= 'Fixed hard disk media'")
        Dim moi As ManagementObject
        For Each moi In s.Get()

            ' A disk may report no serial number; Convert.ToString gives "" for it.
            HDDSerialNumber = Convert.ToString(moi("SerialNumber")).Trim()
            HDDModel = moi("Model").ToString().Trim()

        Next
        s.Dispose()
        ' Serial and model of the last fixed disk enumerated are joined with no separator.
        HDDID = HDDSerialNumber & HDDModel
        Return HDDID
    End Function
    Friend Function GetMotherBoardID() As String
        Dim moSearch As ManagementObjectSearcher
        Dim moReturn As ManagementObjectCollection
        Dim mo As ManagementObject
        Dim strID As String
        strID = String.Empty
        moSearch = New ManagementObjectSearcher("select * from Win32_BaseBoard")
        moReturn = moSearch.Get
        For Each mo In moReturn
            ' As with the processor, the last board enumerated wins.
            strID = mo("SerialNumber")
        Next
        moReturn.Dispose()
        moSearch.Dispose()
        Return strID
    End Function
End Class
