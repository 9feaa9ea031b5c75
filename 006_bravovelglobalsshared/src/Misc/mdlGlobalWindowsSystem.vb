' Windows API declarations used across the shared code: user logon and user name, file
' associations and shell execution, list-view and edit-control messages, file icons, sound
' playback and TAPI dialing. Most entries are bare P/Invoke signatures with matching structures
' and message constants, which callers combine, for example by sending LVM_SETITEM with an LVITEM
' through the SendMessage overload that takes one. The two working helpers are MessageSound, which
' maps an index to a system sound alias and plays it asynchronously, and glDialNumber, which adds
' gsDialPrefix, strips the number to digits and passes it to TAPI assisted telephony.
Imports System.Text
Imports bravovel.globals.shared.Misc
Imports System.Runtime.InteropServices

Namespace Misc
Public Module mdlGlobalWindowsSystem

    ''' <summary>
    ''' Module-wide and writable; glDialNumber puts it in front of every number, so changing it
    ''' affects all later calls.
    ''' </summary>
    Public gsDialPrefix As String = "0"

    ''' <summary>
    ''' With no CharSet given, the runtime uses the ANSI entry point. On success, token receives a
    ''' handle that the caller owns and must close.
    ''' </summary>
    <DllImport("advapi32.dll")>
    Public Function LogonUser(ByVal username As String, ByVal domain As String, ByVal password As String, ByVal logonType As Integer, ByVal logonProvider As Integer, ByRef token As IntPtr) As Boolean
    End Function
#Region "External Functions"

    'Liefert den Benutzernamen
    <DllImport("advapi32.dll")>
    Public Function GetUserName(ByVal lpBuffer As StringBuilder, ByRef nSize As Long) As Long
    End Function

    ''' <summary>
    ''' Declare Auto picks the ANSI or Unicode entry point to suit the platform. lpResult needs room
    ''' for a full path of 260 characters, and a return value above 32 means success.
    ''' </summary>
    Public Declare Auto Function FindExecutable Lib "shell32.dll" ( _
             ByVal lpFile As String, _
             ByVal lpDirectory As String, _
             ByVal lpResult As StringBuilder) As Integer

    'ShellExecute wird benötigt um Datein mit der WinStandarApp zum Dateityp zu öffnen
    <DllImport("shell32.dll")>
    Public Function ShellExecute(ByVal hWnd As IntPtr, _
                                 ByVal lpOperation As String, _
                                 ByVal lpFile As String, _
                                 ByVal lpParameters As String, _
                                 ByVal lpDirectory As String, _
                                 ByVal nShowCmd As Integer) As Integer
    End Function

    'STRUCTUREN für Listview

    <StructLayout(LayoutKind.Sequential, Pack:=8, CharSet:=CharSet.Auto)> _
    Public Structure LVITEM
        ''' <summary>
        ''' Fields are laid out sequentially in native order. SendMessage passes the structure by
        ''' reference with LVM_SETITEM, and mask tells the control which fields to read, for example
        ''' LVIF_TEXT Or LVIF_IMAGE. pszText is a pointer, so the caller allocates and frees the
        ''' text buffer.
        ''' </summary>
        Public mask As Integer
        Public iItem As Integer
        Public iSubItem As Integer
        Public state As Integer
        Public stateMask As Integer
        Public pszText As IntPtr
        Public cchTextMax As Integer
        Public iImage As Integer
        Public lParam As Integer
        Public iIndent As Integer
    End Structure

    ''' <summary>
    ''' The same layout rules as LVITEM apply; this is sent with LVM_SETCOLUMN, and mask LVCF_FMT Or
    ''' LVCF_IMAGE with fmt LVCFMT_IMAGE puts an image in the column header.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=8, CharSet:=CharSet.Auto)> _
    Public Structure LVCOLUMN
        Public mask As Integer
        Public fmt As Integer
        Public cx As Integer
        Public pszText As IntPtr
        Public cchTextMax As Integer
        Public iSubItem As Integer
        Public iImage As Integer
        Public iOrder As Integer
    End Structure


    ''' <summary>
    ''' ABOVE and ONITEMSTATEICON share the value &amp;H8, so a hit test that returns that bit
    ''' cannot tell the two apart.
    ''' </summary>
    <Flags()> _
    Public Enum LVHT_Flags As Integer
        NOWHERE = &H1
        ONITEMICON = &H2
        ONITEMLABEL = &H4
        ONITEMSTATEICON = &H8

        ABOVE = &H8
        BELOW = &H10
        TORIGHT = &H20
        TOLEFT = &H40
    End Enum

    ''' <summary>
    ''' The caller fills x and y in client coordinates; the control writes flags, iItem and iSubItem
    ''' back through the ByRef SendMessage overload.
    ''' </summary>
    Public Structure LV_HITTESTINFO
        Public x As Integer
        Public y As Integer
        Public flags As LVHT_Flags
        Public iItem As Integer
        Public iSubItem As Integer
    End Structure

    Public Enum LVMessages As Integer
        ''' <summary>
        ''' LVM_FIRST + 57 is &amp;H1039. LVM_FIRST is a Long, but the sum fits in Integer.
        ''' </summary>
        SUBITEMHITTEST = (LVM_FIRST + 57)
    End Enum

    'HEXENWERK um Messages zwischen notwendigen Windows Controls auszutauschen
    <DllImport("User32.dll")>
    Public Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function

    ''' <summary>
    ''' The overload is chosen by the lParam type. A ByRef structure is marshalled as a pointer and
    ''' copied back after the call, so whatever the control writes becomes visible to the caller.
    ''' </summary>
    <DllImport("User32.dll")>
    Public Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByRef lParam As LVCOLUMN) As IntPtr
    End Function

    <DllImport("User32.dll")>
    Public Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByRef lParam As LVITEM) As IntPtr
    End Function

    <DllImport("User32.dll")>
    Public Function SendMessage(ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByRef lParam As LV_HITTESTINFO) As IntPtr
    End Function

#End Region

#Region "Declarations"

    ''' <summary>
    ''' There is no StructLayout attribute, but VB structures default to sequential layout, and
    ''' fields declared with Dim are public. cbSize must be set to Marshal.SizeOf of this structure
    ''' before calling ShellExecuteEx.
    ''' </summary>
    Public Structure SHELLEXECUTEINFO
        Dim cbSize As Integer
        Dim fMask As Integer
        Dim hwnd As IntPtr
        <MarshalAs(UnmanagedType.LPTStr)> Public lpVerb As String
        <MarshalAs(UnmanagedType.LPTStr)> Public lpFile As String
        <MarshalAs(UnmanagedType.LPTStr)> Public lpParameters As String
        <MarshalAs(UnmanagedType.LPTStr)> Public lpDirectory As String
        Dim nShow As Integer
        Dim hInstApp As IntPtr
        Dim lpIDList As IntPtr
        <MarshalAs(UnmanagedType.LPTStr)> Public lpClass As String
        Dim hkeyClass As IntPtr
        Dim dwHotKey As Integer
        Dim hIcon As IntPtr
        Dim hProcess As IntPtr
    End Structure

    Public Declare Auto Function ShellExecuteEx Lib "Shell32" (ByRef lpExecInfo As SHELLEXECUTEINFO) As Boolean
    Public Const SEE_MASK_INVOKEIDLIST As Short = &HC
    Public Const SW_SHOW As Short = 5
    Public Const SW_NORMAL As Long = 1
#End Region

#Region "Declarationen für Textboxfunktionen"

    ''' <summary>
    ''' Sent to an edit control: wParam selects the margins with EC_LEFTMARGIN and/or
    ''' EC_RIGHTMARGIN, and lParam carries the left width in its low word and the right width in its
    ''' high word.
    ''' </summary>
    Public Const EM_SETMARGINS As Integer = 211
    Public Const EC_LEFTMARGIN As Integer = &H1

    Public Const EC_RIGHTMARGIN As Integer = &H2

#End Region

#Region "Konstanten und APIs für Listview Funktionen"

    ''' <summary>
    ''' LVM_FIRST and LVM_GETEXTENDEDLISTVIEWSTYLE are constants provided by the Windows API for manipulating the style of list-view controls.
    ''' </summary>
    Public Const LVM_FIRST As Long = &H1000
    ''' <summary>
    ''' Both are offsets from LVM_FIRST: &amp;H1037 reads and &amp;H1036 sets extended styles such
    ''' as LVS_EX_SUBITEMIMAGES, which lets LVITEM images appear in subitems.
    ''' </summary>
    Public Const LVM_GETEXTENDEDLISTVIEWSTYLE As Long = LVM_FIRST + 55
    Public Const LVM_SETEXTENDEDLISTVIEWSTYLE As Long = LVM_FIRST + 54
    Public Const LVS_EX_SUBITEMIMAGES As Long = &H2
    Public Const LVIF_TEXT As Long = &H1
    Public Const LVIF_IMAGE As Long = &H2
    ''' <summary>
    ''' These three are written in decimal: 4102, 4127 and 4122 are LVM_FIRST + 6, + 31 and + 26.
    ''' Like every constant here they are Long, so they need CInt for the Integer msg parameter of
    ''' SendMessage.
    ''' </summary>
    Public Const LVM_SETITEM As Long = 4102
    Public Const LVM_GETHEADER As Long = 4127
    ''' <summary>
    ''' Sent to the header handle returned by LVM_GETHEADER, not to the list view itself; &amp;H1200
    ''' is the base value for header messages.
    ''' </summary>
    Public Const HDM_SETIMAGELIST As Long = &H1200 + 8

    Public Const LVM_SETCOLUMN As Long = 4122

    Public Const LVCF_FMT As Long = &H1
    Public Const LVCF_IMAGE As Long = &H10

    Public Const LVCFMT_RIGHT As Long = &H1
    Public Const LVCFMT_CENTER As Long = &H2

    Public Const LVCFMT_IMAGE As Long = &H800
    Public Const LVCFMT_BITMAP_ON_RIGHT As Long = &H1000

#End Region

#Region "Icon Funktionen"

    ''' <summary>
    ''' Used with the ANSI SHGetFileInfoA, so ByValTStr marshals the two fixed buffers as 260 and 80
    ''' single-byte characters. cbFileInfo should be Marshal.SizeOf of this structure, and an hIcon
    ''' filled through SHGFI_ICON must be freed with DestroyIcon.
    ''' </summary>
    Public Structure SHFILEINFO
        Dim hIcon As IntPtr ' : icon 
        Dim iIcon As Integer ' : icon index 
        Dim dwAttributes As Integer ' : SFGAO_ flags 
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Dim szDisplayName As String ' : display name (or path) 
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Dim szTypeName As String ' : type name 
    End Structure

    Public Declare Function SHGetFileInfo Lib "shell32.dll" Alias "SHGetFileInfoA" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
    ''' <summary>
    ''' Aliased to ANSI entry points; icons returned by ExtractIcon must also be freed with
    ''' DestroyIcon.
    ''' </summary>
    Public Declare Function ExtractIcon Lib "shell32.dll" Alias "ExtractIconA" (ByVal hInst As Integer, ByVal lpszExeFileName As String, ByVal nIconIndex As Integer) As IntPtr
    Public Declare Function ExtractIconEx Lib "shell32.dll" Alias "ExtractIconExA" (ByVal lpszFile As String, ByVal nIconIndex As Integer, ByVal phiconLarge As Integer, ByVal phiconSmall As Integer, ByVal nIcons As Integer) As Integer
    Public Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Integer

    ' Konstanten für die API SHGetFileInfo, SHFILEINFO
    Public Const SHGFI_ICON As Long = &H100

    ' Display name
    Public Const SHGFI_DISPLAYNAME As Long = &H200

    ' Typeninfo holen
    Public Const SHGFI_TYPENAME As Long = &H400

    ''' <summary>
    ''' SHGFI_LARGEICON is 0, so the large icon is the default; combine SHGFI_ICON Or
    ''' SHGFI_SMALLICON to get the small one.
    ''' </summary>
    Public Const SHGFI_SMALLICON As Long = &H1
    Public Const SHGFI_LARGEICON As Long = &H0

#End Region

#Region "RECHNERINFO"

    ''' <summary>
    ''' ASYNC returns at once, NODEFAULT plays nothing when the alias is unknown, and ALIAS treats
    ''' the name as a system sound alias.
    ''' </summary>
    Private Const SND_ASYNC As Long = &H1
    Private Const SND_NODEFAULT As Long = &H2
    Private Const SND_ALIAS As Long = &H10000

    Public Declare Function PlaySound Lib "winmm.dll" Alias "PlaySoundA" ( _
      ByVal lpszName As String, _
      ByVal hModule As IntPtr, _
      ByVal dwFlags As Integer) As IntPtr


    ''' <summary>
    ''' Maps indexes 0 to 16 to system sound aliases; any other index leaves sSound empty, and
    ''' nothing plays.
    ''' </summary>
    Public Sub MessageSound(ByVal nIndex As Integer)

        Dim sSound As String

        sSound = ""

        Select Case nIndex
            Case 0
                sSound = "SystemQuestion"
            Case 1
                sSound = "SystemExclamation"
            Case 2
                sSound = "SystemHand"
            Case 3
                sSound = "Maximize"
            Case 4
                sSound = "MenuCommand"
            Case 5
                sSound = "MenuPopup"
            Case 6
                sSound = "Minimize"
            Case 7
                sSound = "MailBeep"
            Case 8
                sSound = "Open"
            Case 9
                sSound = "Close"
            Case 10
                sSound = "AppGPFault"
            Case 11
                sSound = ".Default"
            Case 12
                sSound = "SystemAsterisk"
            Case 13
                sSound = "RestoreUp"
            Case 14
                sSound = "RestoreDown"
            Case 15
                sSound = "SystemExit"
            Case 16
                sSound = "SystemStart"
        End Select


        MessageSound(sSound)


    End Sub

    Public Sub MessageSound(ByVal sSound As String)

        If sSound <> "" Then
            ' The combined flags come to &H10003 and are converted to Integer for dwFlags; the
            ' return value is ignored.
            PlaySound(sSound, IntPtr.Zero, CInt(SND_ASYNC Or SND_NODEFAULT Or SND_ALIAS))
        End If

    End Sub


    ''' <summary>
    ''' sRufnummer is ByRef and gets gsDialPrefix put in front of it, so the caller's variable
    ''' changes too. Returns 0 on success, or the TAPI error code after showing a message box.
    ''' </summary>
    Public Function glDialNumber(ByRef sRufnummer As String, ByRef sLocation As String) As Long

        Dim sErrorMessage As String
        Dim lErrCode As Integer
        Dim sBasicNummer As String
        Dim lPos As Integer
        Dim sNummer As String

        lErrCode = 0
        sBasicNummer = ""

        sRufnummer = gsDialPrefix & sRufnummer

        ' Keeps only digits and turns + into 00. For example, with prefix "0", "+49 (511) 12"
        ' becomes "0004951112".
        For lPos = 1 To Len(sRufnummer)

            sNummer = Mid(sRufnummer, lPos, 1)
            If sNummer = "+" Then sNummer = "00"
            If IsNumeric(sNummer) Then sBasicNummer = sBasicNummer & sNummer

        Next lPos

        ' sLocation is passed as the called party; the request goes to the Windows Telephony
        ' dialing application, not to a line directly.
        lErrCode = tapiRequestMakeCall(sBasicNummer, "BELREVEX Application Center Solution", sLocation, "")


        ' The cases match the TAPIERR_ constants below; the code is returned whether or not the
        ' message box was shown.
        If Not (lErrCode = 0) Then
            sErrorMessage = ("Error dialing number : ")
            Select Case lErrCode
                Case -2
                    sErrorMessage = sErrorMessage & ("No Windows Telephony dialing " & "application is running and none could be started.")
                Case -3
                    sErrorMessage = sErrorMessage & ("The queue of pending Windows " & "Telephony dialing requests is full.")
                Case -4
                    sErrorMessage = sErrorMessage & ("The phone number is not valid.")
                Case Else
                    sErrorMessage = sErrorMessage & ("Unknown error.")
            End Select

            MsgBox(sErrorMessage)

        End If

        glDialNumber = lErrCode

    End Function

    ''' <summary>
    ''' Returns the DNS host name, which can differ from the NetBIOS computer name.
    ''' </summary>
    Public Function gsGetComputerName() As String

        Return System.Net.Dns.GetHostName()

    End Function

    Public Const TAPIERR_NOREQUESTRECIPIENT As Integer = (-2)
    Public Const TAPIERR_REQUESTQUEUEFULL As Integer = (-3)
    Public Const TAPIERR_INVALDESTADDRESS As Integer = (-4)


    ''' <summary>
    ''' Declare without Auto calls the ANSI entry point; it returns 0 on success or a negative
    ''' TAPIERR code.
    ''' </summary>
    Public Declare Function tapiRequestMakeCall Lib "TAPI32.DLL" (ByVal DestAddress As String, ByVal AppName As String, ByVal CalledParty As String, ByVal Comment As String) As Integer

#End Region


End Module
End Namespace
