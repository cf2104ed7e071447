Imports System.Runtime.InteropServices

''' <summary>
''' Reads the IP Helper API into raw byte buffers and copies fixed-layout records out of them. The
''' results are IP_Address and MAC_Address of an Ethernet adapter.
''' </summary>
Public Class cIPConfig

#Region "Use Windows API"

    ' Const...
    Class IPConfigConst
        Public Const MAX_ADAPTER_NAME As Integer = 128

        Public Const MAX_HOSTNAME_LEN As Integer = 128
        Public Const MAX_DOMAIN_NAME_LEN As Integer = 128
        Public Const MAX_SCOPE_ID_LEN As Integer = 256

        Public Const MAX_ADAPTER_DESCRIPTION_LENGTH As Integer = 128
        Public Const MAX_ADAPTER_NAME_LENGTH As Integer = 256
        Public Const MAX_ADAPTER_ADDRESS_LENGTH As Integer = 8

        Public Const DEFAULT_MINIMUM_ENTITIES As Integer = 32

        ''' <summary>
        ''' The sizing call returns this when the buffer is too small, and it writes the needed byte
        ''' count into the size argument.
        ''' </summary>
        Public Const ERROR_BUFFER_OVERFLOW As Integer = 111
        Public Const ERROR_SUCCESS As Integer = 0
    End Class

    ' Used in IP_ADAPTER_INFO
    Class IPAdapterTypes
        Public Const MIB_IF_TYPE_OTHER As Integer = 1
        ''' <summary>
        ''' These are interface type numbers. Only 6 (Ethernet) affects IP_Address and MAC_Address.
        ''' </summary>
        Public Const MIB_IF_TYPE_ETHERNET As Integer = 6
        Public Const MIB_IF_TYPE_TOKENRING As Integer = 9
        Public Const MIB_IF_TYPE_FDDI As Integer = 15
        Public Const MIB_IF_TYPE_PPP As Integer = 23
        Public Const MIB_IF_TYPE_LOOPBACK As Integer = 24
        Public Const MIB_IF_TYPE_SLIP As Integer = 28
    End Class

    ''' <summary>
    ''' This is a class, not a Structure, so the &lt;Out()&gt; ByVal parameter of
    ''' CopyMemoryFixedInfo copies the native bytes back into these fields. The field order and
    ''' sizes must follow FIXED_INFO, whose string arrays are the length constant plus 4.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Class FixedInfo
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=IPConfigConst.MAX_HOSTNAME_LEN + 4)> _
        Public HostName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=IPConfigConst.MAX_DOMAIN_NAME_LEN + 4)> _
        Public DomainName As String
        Public CurrentServerList As IntPtr
        ''' <summary>
        ''' The first DNS server is embedded by value. Further servers are reached only through its
        ''' NextPointer.
        ''' </summary>
        Public DnsServerList As IPAddrString
        Public NodeType As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=IPConfigConst.MAX_SCOPE_ID_LEN + 4)> _
        Public ScopeId As String
        Public EnableRouting As Integer
        Public EnableProxy As Integer
        Public EnableDns As Integer
    End Class

    ' Get*Params (GetAdaptersInfo, GetInterfaceInfo) returns multiple structures as a linked list
    ' There's a pointer to the next struct in the struct:
    Structure IPAddrString
        Dim NextPointer As IntPtr                       ' internal use only
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> _
        Dim IPAddressString As String                   ' String representation of IP
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> _
        Dim IPMaskString As String                      ' String representation of subnet mask
        Dim Context As Integer                          ' Internal use only
    End Structure

    ''' <summary>
    ''' This record is filled by raw memory copies, so every field must keep the native
    ''' IP_ADAPTER_INFO order and size. Reordering or retyping a field shifts all fields after it.
    ''' </summary>
    Public Structure IPAdapterInfo
        Dim NextPointer As IntPtr                       ' Next structure in the linked list
        Dim ComboIndex As Integer                       ' Internal use only
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=IPConfigConst.MAX_ADAPTER_NAME_LENGTH + 4)> _
        Dim AdapterName As String                       ' Name of the adapter
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=IPConfigConst.MAX_ADAPTER_DESCRIPTION_LENGTH + 4)> _
        Dim Description As String                       ' Description of the adapter
        Dim AddressLength As Integer                    ' Length in bytes of the address
        ''' <summary>
        ''' The native array is always 8 bytes. Only the first AddressLength bytes hold the address.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=IPConfigConst.MAX_ADAPTER_ADDRESS_LENGTH)> _
        Dim Address() As Byte                           ' The physical address (usually a MAC address)
        Dim Index As Integer                            ' Adapter index
        Dim Type As Integer                             ' Type of the adapter
        Dim DhcpEnabled As Integer                      ' != 0 means DHCP is enabled
        Dim CurrentIPAddress As IntPtr                  ' Internally used (actually a pointer to IP_ADDR_STRING
        Dim IPAddressList As IPAddrString               ' List of IP address assigned to the adapter
        Dim GatewayList As IPAddrString                 ' Gateway address
        Dim DhcpServer As IPAddrString                  ' DHCP server address
        ''' <summary>
        ''' As a structure field, Boolean marshals as a 4-byte Win32 BOOL, which keeps the following
        ''' fields aligned.
        ''' </summary>
        Dim HaveWins As Boolean                         ' TRUE if using WINS for name resolution
        Dim PrimaryWinsServer As IPAddrString           ' Primary Wins Server address
        Dim SecondaryWinsServer As IPAddrString         ' Secondary Wins Server Address
        ''' <summary>
        ''' Read later as seconds counted from the Unix epoch.
        ''' </summary>
        Dim LeaseObtained As Integer                    ' Lease start time
        Dim LeaseExpires As Integer                     ' Lease expiration time
    End Structure


    ' Interface information returned by GetInterfaceInfo()
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Public Structure IPAdapterIndexMap
        ''' <summary>
        ''' CharSet.Auto makes Name UTF-16 on Windows: 128 characters of 2 bytes each, so one entry
        ''' is 4 + 256 = 260 bytes.
        ''' </summary>
        Dim Index As Integer
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=IPConfigConst.MAX_ADAPTER_NAME)> _
        Dim Name As String
    End Structure

    ' Interface information returned by GetInterfaceInfo() API
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Public Structure IPInterfaceInfo
        Dim NumAdapters As Integer      ' Number of adapters in current system
        ''' <summary>
        ''' Only the first entry fits here. The entries follow the count directly in the returned
        ''' buffer.
        ''' </summary>
        Dim Adapter As IPAdapterIndexMap    ' One structure for each adapter
    End Structure


    ' The following code emulates the WINIPCFG.EXE program included with Windows
    Class LibWrap
        ' Win32 APIs we'll use:
        ' Get the Network Parameters:
        Declare Auto Function GetNetworkParams Lib "Iphlpapi.dll" (ByVal PFixedInfoBuffer As Byte(), ByRef size As Integer) As Integer
        ' Get Adapter configuration info
        Declare Auto Function GetAdaptersInfo Lib "Iphlpapi.dll" (ByVal PAdapterInfoBuffer As Byte(), ByRef size As Integer) As Integer
        'Get Adapter name info (used on IP Renew/Release)
        Declare Auto Function GetInterfaceInfo Lib "Iphlpapi.dll" (ByVal PIfTableBuffer As Byte(), ByRef size As Integer) As Integer
        ' Copy memory pointed to a data structure block
        Declare Auto Sub CopyMemoryFixedInfo Lib "Kernel32.dll" Alias "RtlMoveMemory" (<Out()> ByVal dest As FixedInfo, ByVal source As Byte(), ByVal size As Integer)
        ''' <summary>
        ''' The size argument must be Marshal.SizeOf of the destination, so exactly one native
        ''' record is read from the pointer.
        ''' </summary>
        Declare Auto Sub CopyMemoryIPAddrString Lib "Kernel32.dll" Alias "RtlMoveMemory" (ByRef dest As IPAddrString, ByVal source As IntPtr, ByVal size As Integer)
        Declare Auto Sub CopyMemoryIPAdapterInfo Lib "Kernel32.dll" Alias "RtlMoveMemory" (ByRef dest As IPAdapterInfo, ByVal source As Byte(), ByVal size As Integer)
        Declare Auto Sub CopyMemoryIPAdapterInfoP Lib "Kernel32.dll" Alias "RtlMoveMemory" (ByRef dest As IPAdapterInfo, ByVal source As IntPtr, ByVal size As Integer)
        ''' <summary>
        ''' Passing an array element ByRef hands the API the address of that element, so the copy
        ''' starts at that byte offset.
        ''' </summary>
        Declare Auto Sub CopyMemoryInt Lib "Kernel32.dll" Alias "RtlMoveMemory" (ByRef dest As Integer, ByRef source As Byte, ByVal size As Integer)
        Declare Auto Sub CopyMemoryIPAdapterIndexMap Lib "Kernel32.dll" Alias "RtlMoveMemory" (ByRef dest As IPAdapterIndexMap, ByRef source As Byte, ByVal size As Integer)
        ' Get MAC address, etc...
        Declare Auto Function IpReleaseAddress Lib "Iphlpapi.dll" (ByRef AdapterInfo As IPAdapterIndexMap) As Integer
        Declare Auto Function IpRenewAddress Lib "Iphlpapi.dll" (ByRef AdapterInfo As IPAdapterIndexMap) As Integer
    End Class

#End Region

    Private isDebugPrint As Boolean ' Debug print.

    Public IP_Address As String = ""
    ''' <summary>
    ''' MAC_Address is cleared at the start of each enumeration. IP_Address is not, so it keeps an
    ''' earlier value when no Ethernet adapter is found.
    ''' </summary>
    Public MAC_Address As String = ""


#Region "IP環境取得"
    ''' <summary>
    ''' Returns False as soon as any IP Helper call fails, and True once every adapter has been
    ''' walked.
    ''' </summary>
    Public Function IPConfig(Optional ByVal isPrint As Boolean = False) As Boolean
        ' *
        ' * 機能：取得完了フラグ
        ' * 機能：IP環境を参照する
        ' *
        ' * <<Input>>
        ' *    なし

        ' *
        ' * <<Output>>
        ' *    MAC_Address : MAC Address
        ' *    IP_Address : IP Addres

        '--- Declare -------------------------------------------------------- 
        Dim sRet As Integer                 ' Return for Apis. 
        Dim sdtRet As Integer               ' Return for Apis get Structure Length 
        Dim sbufData As Byte()
        Dim getFixed As FixedInfo
        Dim iNdx As Integer
        Dim getIpAddrPtr As IntPtr
        Dim getIpAddress As IPAddrString
        Dim isLanOK As Boolean
        Dim isEthernet As Boolean
        Dim isRelease As Boolean
        Dim isRenew As Boolean
        Dim iAdapterIndex As Integer
        Dim isLeaseShow As Boolean
        Dim bufData As Byte()
        Dim AdapterInfo As IPAdapterInfo
        Dim AdapterPtr As IntPtr
        Dim AddrPtr As IntPtr
        Dim AddrInfo As IPAddrString
        Dim MACAddress As String
        Dim LeaseObtainedDate As Date
        Dim LeaseExpiresDate As Date
        Dim NumEntries As Integer
        Dim vars As Integer
        Dim countvars As Integer
        ' Buffer for IPInterfaceInfo structure Returned by GetInterfaceInfo():
        Dim bufIfTable As Byte()
        'Container for GetInterfaceInfo() results.
        '  Used to obtain the NAME of the adapter for use with: IphlpIp Release and 
        '  Renew Address procedure.
        Dim curInfo As IPInterfaceInfo
        Dim curMap As IPAdapterIndexMap

        ' Stored per call, so every DebugPrint during this run follows the isPrint given here.
        isDebugPrint = isPrint

        '**********************************************************************
        '
        '**********************************************************************
        isLanOK = False
        isEthernet = False
        isRelease = False
        isRenew = False
        isLeaseShow = False
        iAdapterIndex = 0

        '*********************************************************************** 
        '   (1) Get the length of the info structure. First call to get the 
        '      length by setting the size paramter to zero. The return value should 
        ' te ErrorSuccess, indicating insufficient Buffer: 
        '*********************************************************************** 
        sdtRet = 0
        ' A Nothing buffer with size 0 only asks for the required length. ERROR_BUFFER_OVERFLOW is
        ' the expected answer, with sdtRet now holding the byte count.
        sRet = LibWrap.GetNetworkParams(Nothing, sdtRet)
        ' If 0 returned - no info available!... 
        ' If not zero or "111", there was an error... 
        If sRet <> IPConfigConst.ERROR_SUCCESS And sRet <> IPConfigConst.ERROR_BUFFER_OVERFLOW Then
            DebugPrint("Error invoking GetNetworkParams() : " & sRet)
            IPConfig = False
            Exit Function
        End If

        '*********************************************************************** 
        '   (2) Allocate a buffer of the correct size. 
        '   (3) Make a second call to the function, passing the buffer as a parameter 
        '      to retrieve the FIXED_INFO structure. 
        '*********************************************************************** 
        ReDim sbufData(sdtRet)                    ' Allocated needed Byte array 
        ' ReDim takes an upper bound, so the buffer is sdtRet + 1 bytes while the API is told
        ' sdtRet.
        sRet = LibWrap.GetNetworkParams(sbufData, sdtRet)
        ' If an error code is returned, can't continue... 
        If sRet <> IPConfigConst.ERROR_SUCCESS Then
            DebugPrint("Error invoking GetNetworkParams() " & sRet)
            IPConfig = False
            Exit Function
        End If

        '*********************************************************************** 
        '   (4) Cast the results into a FIXED_INFO structure. 
        '*********************************************************************** 
        getFixed = New FixedInfo
        ' Only the fixed part at the start of the buffer is copied. The DNS list beyond the first
        ' entry is followed through native pointers.
        LibWrap.CopyMemoryFixedInfo(getFixed, sbufData, Marshal.SizeOf(getFixed))

        '*********************************************************************** 
        '   (5) Display the members of the FIXED_INFO structure. 
        '*********************************************************************** 
        DebugPrint("Windows IP Configuration:")
        DebugPrint("", isDebugPrint)
        DebugPrint(vbTab & vbTab & "HostName....................: " & getFixed.HostName)
        DebugPrint(vbTab & vbTab & "DomainName..................: " & getFixed.DomainName)

        ' More..., Loop for the list of DNS Servers.. 
        getIpAddress = New IPAddrString()
        ' First, print the one that's included in the FIXED_INFO structure: 
        DebugPrint(vbTab & vbTab & "DnsServerList...............: " & getFixed.DnsServerList.IPAddressString)
        ' Retrieve the additional structures from the linked list, starting with getFixed.DnsServerList.NextPointer:
        getIpAddrPtr = getFixed.DnsServerList.NextPointer

        ' A zero NextPointer ends the list. The first entry was already printed from DnsServerList
        ' itself.
        While (getIpAddrPtr.ToInt32 <> 0)           ' While we have valid pointers (not zero) 
            ' Get the info from the unmanaged pointer to a managed structure
            LibWrap.CopyMemoryIPAddrString(getIpAddress, getIpAddrPtr, Marshal.SizeOf(getIpAddress))
            DebugPrint(vbTab & vbTab & "                              " & getIpAddress.IPAddressString)
            ' Keep getting pointers until there aren't any more...
            getIpAddrPtr = getIpAddress.NextPointer
        End While

        ' Print NodeType in English: 
        Select Case getFixed.NodeType
            ' These are the NetBIOS node types: 1 = B-node, 2 = P-node, 4 = M-node, 8 = H-node.
            Case 1
                DebugPrint(vbTab & vbTab & "NodeType................... : Broadcast")
            Case 2
                DebugPrint(vbTab & vbTab & "NodeType................... : Peer to Peer")
            Case 4
                DebugPrint(vbTab & vbTab & "NodeType................... : Mixed")
            Case 8
                DebugPrint(vbTab & vbTab & "NodeType................... : Hybrid")
            Case Else
                DebugPrint(vbTab & vbTab & "NodeType................... : Unknown")
        End Select
        If getFixed.EnableRouting <> 0 Then
            DebugPrint(vbTab & vbTab & "IP RoutingEnabled.......... : Yes")
        Else
            DebugPrint(vbTab & vbTab & "IP Routingenabled.......... : No")
        End If
        If getFixed.EnableProxy <> 0 Then
            DebugPrint(vbTab & vbTab & "WINS ProxyEnabled.......... : Yes")
        Else
            DebugPrint(vbTab & vbTab & "WINS Proxy notenabled...... : No")
        End If
        If getFixed.EnableDns <> 0 Then
            DebugPrint(vbTab & vbTab & "NetBIOS Resolution UsesDNS  : Yes")
        Else
            DebugPrint(vbTab & vbTab & "NetBIOS Resolution UsesDNS  : No")
        End If

        DebugPrint("")

        '*********************************************************************** 
        '   (4) Now get all configured interfaces. Make the initial call with 
        '       the buffer set to zero 
        '*********************************************************************** 
        sdtRet = 0                              ' Reset to zero 
        ' Same two-call sizing as GetNetworkParams: first ask for the length, then fill the
        ' buffer.
        sRet = LibWrap.GetAdaptersInfo(Nothing, sdtRet)
        If sRet <> IPConfigConst.ERROR_SUCCESS And sRet <> IPConfigConst.ERROR_BUFFER_OVERFLOW Then
            DebugPrint("Error invoking GetAdaptersInfo() : " & sRet)
            IPConfig = False
            Exit Function
        End If

        '*********************************************************************** 
        '   (5) Now make a second call to GetAdapterInfo, getting the size 
        '       returned from the previous call. This call will fill the buffer 
        '       with IP_ADAPTER_INFO structures, each containing information as 
        '       found in the IP_ADAPTER_INFO structure listed previously. One 
        '       structure for each configured interface is returned. 
        '*********************************************************************** 
        ReDim bufData(sdtRet)                       ' Allocate the buffer array 
        AdapterInfo = New IPAdapterInfo             ' Allocate the class for Info from 
        ' the API; it's a structure
        sRet = LibWrap.GetAdaptersInfo(bufData, sdtRet)
        If sRet <> IPConfigConst.ERROR_SUCCESS Then
            DebugPrint("Error invoking GetAdaptersInfo() : " & sRet)
            IPConfig = False
            Exit Function
        End If
        ' The first adapter record sits at the start of the buffer. Later ones are reached only
        ' through NextPointer.
        LibWrap.CopyMemoryIPAdapterInfo(AdapterInfo, bufData, Marshal.SizeOf(AdapterInfo))

        ' Start enumerating adapters. See if we have more than one: 
        MAC_Address = ""
        ' Loop all adapters until the NextPointer.. 
        Do
            ' Write the info to the console from the managed structure 
            ' Max length of the pointer*2...
            isEthernet = False
            ' isEthernet is reset for each adapter and set only for type 6, so the MAC and IP copies
            ' below take the last Ethernet adapter in the list. isLanOK is never reset inside the
            ' loop, so once it is True it stays True for every later adapter.
            Select Case AdapterInfo.Type
                Case IPAdapterTypes.MIB_IF_TYPE_ETHERNET
                    ' Console.Write always runs, whatever isDebugPrint says.
                    Console.Write("Ethernet adapter ")
                    isLanOK = True
                    isEthernet = True
                Case IPAdapterTypes.MIB_IF_TYPE_TOKENRING
                    Console.Write("Token Ring adapter ")
                Case IPAdapterTypes.MIB_IF_TYPE_FDDI
                    Console.Write("FDDI adapter ")
                Case IPAdapterTypes.MIB_IF_TYPE_PPP
                    Console.Write("PPP adapter ")
                Case IPAdapterTypes.MIB_IF_TYPE_LOOPBACK
                    Console.Write("Loopback adapter ")
                Case IPAdapterTypes.MIB_IF_TYPE_SLIP
                    Console.Write("Slip adapter ")
                Case IPAdapterTypes.MIB_IF_TYPE_OTHER
                    Console.Write("Other type of adapter")
                Case Else
                    Console.Write("Other adapter ")    ' Adapter type not in MSDN description. 
            End Select
            DebugPrint(AdapterInfo.AdapterName & vbCr)
            DebugPrint(vbTab & vbTab & "AdapterIndex............... : " & AdapterInfo.Index.ToString)
            DebugPrint(vbTab & vbTab & "Description.................: " & AdapterInfo.Description)
            ' Loop through the array holding the address in bytes (using AddressLength property), 
            ' to retrieve each address. 
            MACAddress = ""
            ' Each byte becomes two upper-case hex digits, with "-" between bytes. For example, 6
            ' bytes 00 1A 2B 3C 4D 5E give 00-1A-2B-3C-4D-5E (17 characters). AddressLength 0
            ' gives "".
            For iNdx = 0 To AdapterInfo.AddressLength - 1
                If iNdx = AdapterInfo.AddressLength - 1 Then
                    ' Right("0" & Hex(b), 2) pads a single digit, e.g. 5 becomes 05.
                    MACAddress = MACAddress & Right("0" & Hex(AdapterInfo.Address(iNdx)), 2)
                Else
                    MACAddress = MACAddress & Right("0" & Hex(AdapterInfo.Address(iNdx)), 2) & "-"
                End If
            Next
            DebugPrint(vbTab & vbTab & "Physical Address............: " & MACAddress)
            If isEthernet = True Then
                MAC_Address = MACAddress
            End If

            If AdapterInfo.DhcpEnabled <> 0 Then
                DebugPrint(vbTab & vbTab & "DHCPEnabled................ : Yes")
            Else
                DebugPrint(vbTab & vbTab & "DHCPEnabled................ : No")
            End If
            DebugPrint(vbTab & vbTab & "IPAddress.................. : " & AdapterInfo.IPAddressList.IPAddressString)
            If isEthernet = True Then
                ' Only the first address of the adapter is kept. Additional addresses in the
                ' linked list are printed but not stored.
                IP_Address = AdapterInfo.IPAddressList.IPAddressString
            End If

            DebugPrint(vbTab & vbTab & "SubnetMask................. : " & AdapterInfo.IPAddressList.IPMaskString)

            ' Loop for additional IP Addresses: 
            ' Check NextPointer... if valid, loop again...
            ' Declare variables and allocate. 
            AddrPtr = AdapterInfo.IPAddressList.NextPointer
            ' Loop for next Address if NextPointer it's valid... 
            AddrInfo = New IPAddrString()
            ' A zero NextPointer ends the list of extra addresses. Each IPAddrString is copied out
            ' before its NextPointer is read.
            While AddrPtr.ToInt32 <> 0                  ' While there are more sub-IP addresses.. 
                ' Get the information from the pointer to a structure: 
                LibWrap.CopyMemoryIPAddrString(AddrInfo, AddrPtr, Marshal.SizeOf(AddrInfo))
                DebugPrint(vbTab & vbTab & "IPAddress.................. : " & AddrInfo.IPAddressString)
                DebugPrint(vbTab & vbTab & "SubnetMask................. : " & AddrInfo.IPMaskString)
                ' Get next pointer from information... 
                AddrPtr = AddrInfo.NextPointer
            End While                           ' Keep looping for all IP's retrieved. 

            DebugPrint(vbTab & vbTab & "DefaultGateway............. : " & AdapterInfo.GatewayList.IPAddressString)

            ' Loop for additional Gateways: 
            ' Again, declare variables and assign: 
            AddrPtr = AdapterInfo.GatewayList.NextPointer
            ' Loop through next pointer while there are more: 
            AddrInfo = New IPAddrString()
            ' Same walk as for addresses. Only the first gateway is embedded in the adapter
            ' record.
            While AddrPtr.ToInt32 <> 0           ' While there are more sub-IP addresses.. 
                ' Get the information from the pointer to a structure: 
                LibWrap.CopyMemoryIPAddrString(AddrInfo, AddrPtr, Marshal.SizeOf(AddrInfo))

                ' Print a structure member: 
                DebugPrint(vbTab & vbTab & "GatewayAddress............. : " & AddrInfo.IPAddressString)
                ' Get next pointer from information... 
                AddrPtr = AddrInfo.NextPointer
            End While                           ' Keep looping for all IP's retrieved. 

            DebugPrint(vbTab & vbTab & "DHCPServer................. : " & AdapterInfo.DhcpServer.IPAddressString)
            DebugPrint(vbTab & vbTab & "Primary WINSServer......... : " & AdapterInfo.PrimaryWinsServer.IPAddressString)
            DebugPrint(vbTab & vbTab & "GatewayAddress............. : " & AdapterInfo.SecondaryWinsServer.IPAddressString)

            ' DHCP Lease information. 
            If isLanOK = True Then
                ' AddSeconds counts from the epoch, e.g. 86400 gives one day later. The result has
                ' no time zone conversion.
                LeaseObtainedDate = #1/1/1970#
                LeaseExpiresDate = #1/1/1970#
                LeaseObtainedDate = LeaseObtainedDate.AddSeconds(AdapterInfo.LeaseObtained)
                LeaseExpiresDate = LeaseExpiresDate.AddSeconds(AdapterInfo.LeaseExpires)
                DebugPrint(vbTab & vbTab & "LeaseObtained.............. : " & LeaseObtainedDate.ToString)
                DebugPrint(vbTab & vbTab & "LeaseExpires............... : " & LeaseExpiresDate.ToString)
            End If

            ' Get next pointer from information...  
            AdapterPtr = AdapterInfo.NextPointer
            ' The record is overwritten only when there is a next adapter. The loop condition
            ' tests the same pointer, so the last adapter is handled exactly once.
            If AdapterPtr.ToInt32 <> 0 Then    ' If we have another adapter, get that info... 
                LibWrap.CopyMemoryIPAdapterInfoP(AdapterInfo, AdapterPtr, Marshal.SizeOf(AdapterInfo))
            End If

            DebugPrint("")
            DebugPrint("")
        Loop While AdapterPtr.ToInt32 <> 0     ' If no more adaptors, thats all! 

        '***********************************************************************
        '   (6) Release or Renew the IP Address (DHCP Only). Release first, 
        '       then Renew. 
        '       a) The IP_ADAPTER_INFO structure doesn't have enough info to 
        '          renew or release an IP address from a particular adapter 
        '          though. You need a name which can only be retrieved through 
        '          the API call GetInterfaceInfo().
        '***********************************************************************
        ' Check current Interface information.. 
        ' Call GetInterfaceInfo() for the length of the interfaces, making data 
        ' value zero. 
        sdtRet = 0                              ' Reset to zero 
        If isRelease Or isRenew Then
            LibWrap.GetInterfaceInfo(Nothing, sdtRet)
            If sRet <> IPConfigConst.ERROR_SUCCESS And sRet <> IPConfigConst.ERROR_BUFFER_OVERFLOW Then
                DebugPrint("Error invoking GetInterfaceInfo() : " & sRet)
                IPConfig = False
                Exit Function
            End If

            ' Now make the second call to get info. 
            ReDim bufIfTable(sdtRet)            ' Allocate the buffer array 
            curInfo = New IPInterfaceInfo           ' Allocate the class for Info 
            sRet = LibWrap.GetInterfaceInfo(bufIfTable, sdtRet)
            If sRet <> IPConfigConst.ERROR_SUCCESS Then
                DebugPrint("Error Value from GetInterfaceInfo(): " & sRet)
                IPConfig = False
                Exit Function
            End If

            ' Get the number of entries from the first part of data. This is an integer: 
            ' Take the array of Bytes, convert to one integer. 
            NumEntries = 0                  ' Number of adapters found
            vars = 0                    ' Position 0..3 are Integer number of adapters found TF 
            LibWrap.CopyMemoryInt(NumEntries, bufIfTable(vars), 4)  ' integer in the array of bytes.
            vars = vars + 4                    ' Move to the next position after number of adapters 
            ' Check for no entries. If none, exit sub.
            If NumEntries = 0 Then
                DebugPrint("No Adpaters found")
                IPConfig = False
                Exit Function
            End If

            'Loop for all adapters, writing the info, and checking against the 
            '   desired adapter: 
            curMap = New IPAdapterIndexMap          ' Allocate the class: 
            For countvars = 0 To (NumEntries - 1)
                ' On each interation, convert the bytes into a structure. 
                LibWrap.CopyMemoryIPAdapterIndexMap(curMap, bufIfTable(vars), Marshal.SizeOf(curMap))
                vars = vars + Marshal.SizeOf(curMap)

                ' Check the index number and perform Release or Renew if we have a match. 
                If iAdapterIndex = curMap.Index Then
                    ' This is the proper interface, perform the release 
                    If isRelease Then
                        sRet = LibWrap.IpReleaseAddress(curMap)
                        If sRet <> IPConfigConst.ERROR_SUCCESS Then
                            DebugPrint("Error invoking IPRelease: " & sRet)
                            IPConfig = False
                            Exit Function
                        Else                    ' Added for debugging purposes 
                            DebugPrint("IP Address Released....")
                        End If
                    End If

                    ' This is the proper interface, perform the renew 
                    If isRenew Then
                        sRet = LibWrap.IpRenewAddress(curMap)
                        If sRet <> IPConfigConst.ERROR_SUCCESS Then
                            DebugPrint("Error invoking IPRenew: " & sRet)
                        End If
                        IPConfig = False
                        Exit Function
                    Else                    ' Added for debugging purposes 
                        DebugPrint("IP Address Renewed....")
                    End If
                End If
            Next ' Next count in the countvars. 
        End If      ' Any address release or renew; do here... 

        ' If it made it this far, it was successful.. 
        IPConfig = True
        Exit Function

    End Function

    ''' <summary>
    ''' With isMsg True the isDebugPrint check is skipped. Otherwise the call returns at once when
    ''' isDebugPrint is False.
    ''' </summary>
    Private Sub DebugPrint(ByVal s As String, Optional ByVal isMsg As Boolean = False)
        ' デバッグ印刷.
        If isMsg Then
        Else
            ' 不要な時はデバッグ出力しない.
            If isDebugPrint = False Then Exit Sub
        End If
        Console.WriteLine(s)
    End Sub
#End Region

End Class
