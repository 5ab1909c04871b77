Imports System.Web
Imports System.Management
Imports System.Net.NetworkInformation

''' <summary>
''' Classe per la generazione delle licenze
''' </summary>
Public Class License

    ''' <summary>
    ''' Restituisce l'ID della CPU
    ''' </summary>
    Function GetCPUId() As String
        Dim CPUId As String = ""
        ' Reads ProcessorID from the first Win32_Processor instance WMI returns, and any further
        ' instances are ignored.
        Dim WMI As New ManagementClass("Win32_Processor")
        Dim MOS As ManagementObjectCollection = WMI.GetInstances
        Return CStr(MOS(0)("ProcessorID").ToString)
    End Function
    ''' <summary>
    ''' Restituisce il serial number della scheda madre
    ''' </summary>
    Function GetMoboId() As String
        Dim MoboId As String = ""
        ' Reads SerialNumber from the first Win32_Baseboard instance only.
        Dim WMI As New ManagementClass("Win32_Baseboard")
        Dim MOS As ManagementObjectCollection = WMI.GetInstances
        Return CStr(MOS(0)("SerialNumber").ToString)
    End Function
    ''' <summary>
    ''' Restituisce il codice seriale del sistema operativo
    ''' </summary>
    Function GetOsSerial()
        Dim wmi As New ManagementObjectSearcher("Select * From Win32_OperatingSystem")
        Dim wmiResults As ManagementObjectCollection = wmi.Get()
        Dim obj As ManagementObject
        Dim _serialNumber As String = String.Empty
        ' When several instances are returned, the last one's serial wins. If none are returned,
        ' String.Empty comes back.
        For Each obj In wmiResults
            _serialNumber = CStr(obj("SerialNumber"))
        Next
        Return _serialNumber
    End Function


    ''' <summary>
    ''' Verifica la validità di una chiave di licenza
    ''' </summary>
    Function IsValidOLD(VersionPremium As Short, VersionPremiumLicense As String)
        ' Works from a fixed ID string rather than from caller input or the hardware queries
        ' above.
        Dim arrID As String = "BFEBFBFF000206A7"
        Dim Total As Integer = 1
        Dim Singolo As String

        ' Each character IsNumeric accepts, other than "0", multiplies Total. Letters are skipped
        ' and zeros are skipped, so the product stays at least 1.
        For i As Short = 0 To arrID.Length - 1
            Singolo = arrID.Substring(i, 1)
            If IsNumeric(Singolo) Then

                If Singolo <> "0" Then
                    Total *= CInt(Singolo)
                End If

            End If
        Next


        ' Scales the digit product by the premium level and the constant 1979.
        Total = Total * VersionPremium * 1979

        Dim ret As Boolean = False
        If VersionPremiumLicense = CStr(Total) Then
            ret = True
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Verifica la validità di una chiave di licenza
    ''' </summary>
    Function IsValid(VersionPremium As Short, VersionPremiumLicense As String, UniqueId As String)
        Dim vp As Short = VersionPremium
        ' A premium level of 0 is treated as 3.
        If vp = 0 Then
            vp = 3
        End If
        Dim arrID As String = UniqueId
        Dim Total As Integer = 1
        Dim Singolo As String

        ' Same digit product as IsValidOLD, but taken from the UniqueId the caller passes in.
        For i As Short = 0 To arrID.Length - 1
            Singolo = arrID.Substring(i, 1)
            If IsNumeric(Singolo) Then

                If Singolo <> "0" Then
                    Total *= CInt(Singolo)
                End If

            End If
        Next


        ' For example, UniqueId "A1B203" with VersionPremium 0 gives digits 1·2·3 = 6, then
        ' 6·3·201401 = 3625218.
        Total = Total * vp * 201401

        Dim ret As Boolean = False
        ' The key must equal the decimal text exactly, so extra spaces or leading zeros make it
        ' fail.
        If VersionPremiumLicense = CStr(Total) Then
            ret = True
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Computes the same value IsValidOLD compares against, so its result passes IsValidOLD for the
    ''' same VersionPremium.
    ''' </summary>
    Function getLicenseOLD(VersionPremium As Short) As String
        Dim arrID As String = "BFEBFBFF000206A7"
        Dim Total As Integer = 1
        Dim Singolo As String

        For i As Short = 0 To arrID.Length - 1
            Singolo = arrID.Substring(i, 1)
            If IsNumeric(Singolo) Then

                If Singolo <> "0" Then
                    Total *= CInt(Singolo)
                End If

            End If
        Next


        Total = Total * VersionPremium * 1979

        Dim ret As Boolean = False
        Return CStr(Total)
    End Function

    Public Function GetUniqueId() As String
        ' The unique ID is the processor ID from GetCPUId.
        Return Me.GetCPUId()
    End Function
End Class
