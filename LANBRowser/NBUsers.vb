''' <summary>
''' Enumerates the accounts of a Windows domain or server and reports each one to listeners through
''' events, returning how many were reported. GetDomainDevices and GetDomainUsersFast page through
''' NetQueryDisplayInformation, at level 2 for machine accounts and level 1 for user accounts. Each
''' page is a native buffer that they walk record by record, reading each string through its pointer
''' and raising UserInfox or UserInfoz. They then free the buffer and resume from the last record's
''' next index while the call reports more data. GetDomainUsersFast2 gets the same user details
''' through the ADSI WinNT provider instead, and GetDomainUsersFast records a failing status in
''' GDDError for GetDomainDevicesError to return.
''' </summary>
Public Class NBUsers

    Public Event UserInfoxB(ByVal Username As String, _
                    ByVal Usercomment As String, _
                    ByVal UserFlags As Integer, ByVal isdisabled As Boolean, ByVal Thenumber As Integer)

    Public Event UserInfozb(ByVal Username As String, _
                    ByVal Usercomment As String, ByVal FUllname As String, _
                    ByVal Domain As String, ByVal IsDisabled As Boolean, ByVal TheNumber As Integer)

    Public Event UserInfoz(ByVal Username As String, _
                    ByVal Usercomment As String, ByVal FUllname As String, _
                    ByVal Domain As String, ByVal IsDisabled As Boolean)


    Public Event UserInfox(ByVal Username As String, _
                       ByVal Usercomment As String, _
                       ByVal UserFlags As Integer, ByVal isdisabled As Boolean)

    ''' <summary>
    ''' User account flag bits; the disabled test below uses the &amp;H2 value directly rather than
    ''' these names.
    ''' </summary>
    Private Const UF_SCRIPT As Integer = &H1
    Private Const UF_ACCOUNTDISABLE As Integer = &H2
    Private Const UF_HOMEDIR_REQUIRED As Integer = &H8
    Private Const UF_LOCKOUT As Integer = &H10
    Private Const UF_PASSWD_NOTREQD As Integer = &H20
    Private Const UF_PASSWD_CANT_CHANGE As Integer = &H40
    ' /NESTED STRUCTURES, CONSTANTS, AND APIS
    Private Const NERR_SUCCESS As Integer = 0
    ''' <summary>
    ''' Status NetQueryDisplayInformation returns when more entries remain than it delivered; both
    ''' paging loops repeat while they see it.
    ''' </summary>
    Private Const ERROR_MORE_DATA As Integer = 234
    Private Const MAX_PREFERRED_LENGTH As Integer = 65535

    Private Const FILTER_TEMP_DUPLICATE_ACCOUNT As Integer = &H1
    Private Const FILTER_NORMAL_ACCOUNT As Integer = &H2
    Private Const FILTER_INTERDOMAIN_TRUST_ACCOUNT As Integer = &H8
    Private Const FILTER_WORKSTATION_TRUST_ACCOUNT As Integer = &H10
    Private Const FILTER_SERVER_TRUST_ACCOUNT As Integer = &H20

    ''' <summary>
    ''' Last failing status from GetDomainUsersFast; it is reset to 0 at the start of that call, so
    ''' it reads 0 after a success.
    ''' </summary>
    Private GDDError As Integer

    ''' <summary>
    ''' Native layout of one level-2 record: each field is four bytes, name and comment are
    ''' addresses of strings in native memory, and next_index is where a follow-up query resumes. At
    ''' 20 bytes per record, the third record starts at the buffer address plus 40.
    ''' </summary>
    Private Structure NET_DISPLAY_MACHINE
        Public usri2_name As Integer
        Public usri2_comment As Integer
        Public usri2_flags As Integer
        Public usri2_user_id As Integer
        Public usri2_next_index As Integer
    End Structure
    ''' <summary>
    ''' Level-1 counterpart with a full-name address added: six four-byte fields, 24 bytes per
    ''' record.
    ''' </summary>
    Private Structure NET_DISPLAY_USER
        Public usri1_name As Integer
        Public usri1_comment As Integer
        Public usri1_flags As Integer
        Public usri1_full_name As Integer
        Public usri1_user_id As Integer
        Public usri1_next_index As Integer
    End Structure
    ''' <summary>
    ''' Auto marshals Servername as Unicode on NT-based Windows, which is why the returned strings
    ''' are read with PtrToStringAuto.
    ''' </summary>
    Private Declare Auto Function NetQueryDisplayInformation Lib "netapi32" _
    (ByVal Servername As String, ByVal level As Integer, ByVal index As Integer, ByVal entriesrequested As Integer, ByVal _
    prefmaxlen As Integer, ByRef returnedcount As Integer, ByRef bufptr As Integer) As Integer
    Private Declare Function NetAPIBufferAllocate Lib "netapi32.dll" Alias "NetApiBufferAllocate" (ByVal ByteCount As Integer, ByVal Ptr As Integer) As Integer
    Public Declare Ansi Sub NetAPIBufferFree Lib "NetAPI32.dll" Alias "NetApiBufferFree" (ByVal TPtr As Integer)
    Private Declare Function lstrlenW Lib "kernel32" (ByVal lpString As Integer) As Integer

    'Must have a case no error that returns how many devices are on his domain

    Public Function GetDomainDevicesError() As Integer
        ' Returns the status from the latest GetDomainUsersFast call; GetDomainDevices never
        ' writes this field.
        Return (GDDError)
    End Function

    ''' <summary>
    ''' Counts machine accounts on the primary domain controller of zdev, raising UserInfox for
    ''' each; returns 0 without querying when no controller name comes back.
    ''' </summary>
    Public Function GetDomainDevices(ByVal zdev As String) As Integer

        Dim bufPtr As Integer, ByThis As Byte()

        ReDim ByThis(512)

        Dim bufptr2 As Integer, entriesread As Integer, totalentries As Integer, thecount As Integer
        Dim thefreeptr As Integer

        Dim lpBuff As Integer  '  coming from c++

        Dim li As Integer
        Dim Result As Integer
        Dim sServer As String

        Dim TypeACount As Integer

        Dim theNetEnum As New CNetEnum()

        TypeACount = 0
        Dim sdev As String

        ' CNetEnum resolves the domain name to its primary controller; an empty result means there
        ' is nothing to query.
        sdev = theNetEnum.GetPrimaryDC(zdev)
        If Len(sdev) = 0 Then
            GetDomainDevices = 0
            Exit Function
        End If
        sServer = sdev

        sServer = sServer

        ' Strips a leading double backslash, so "\\DC1" becomes "DC1": Mid from position 3 drops
        ' the first two characters.
        If InStr(sServer, "\\") = 1 Then
            sServer = Mid(sServer, 3, Len(sServer))
        End If


        thefreeptr = 0

        ' totalentries is passed in the preferred maximum length position, so the query receives
        ' -1 there.
        totalentries = -1
        entriesread = 0
        thecount = 0
        li = 0

        Dim lli As Integer
        ' Asks for at most 1000 entries per page.
        lli = 1000

        Dim MMM As Integer
        Dim previndex As Integer

        Dim ServerInfo As NET_DISPLAY_MACHINE

        ' Each pass fetches one page starting at index li, and the buffer is freed at the end of
        ' the pass whether or not records were read.
        Do

            Result = NetQueryDisplayInformation(sServer, 2, li, lli, totalentries, _
            entriesread, bufPtr)

            If Result = NERR_SUCCESS Or Result = ERROR_MORE_DATA Then

                Dim mnmn As Integer

                ' mnmn walks the buffer: it starts at the first record and grows by one record
                ' size per entry.
                mnmn = bufPtr

                Dim mstr_Rec As String

                For thecount = 0 To entriesread - 1
                    ' assign the Memory to your passed pointed variable
                    Dim ptr As New System.IntPtr(CInt(mnmn))
                    ' Copies the fixed-size record at mnmn into a managed structure; its string
                    ' fields are still addresses in native memory, so they are read before
                    ' NetAPIBufferFree runs.
                    ServerInfo = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, GetType(NET_DISPLAY_MACHINE)), NET_DISPLAY_MACHINE)
                    Dim deez As String

                    ptr = New System.IntPtr(CInt(ServerInfo.usri2_name))
                    deez = System.Runtime.InteropServices.Marshal.PtrToStringAuto(ptr)
                    ptr = New System.IntPtr(CInt(ServerInfo.usri2_comment))
                    Dim comm As String

                    comm = System.Runtime.InteropServices.Marshal.PtrToStringAuto(ptr)
                    'flags and disabled
                    Dim cdis As Boolean
                    ' Bit &H2 marks a disabled account: flags &H3 give True, flags &H1 give False.
                    cdis = ((ServerInfo.usri2_flags And &H2) = &H2)
                    Dim iflags As Integer
                    iflags = ServerInfo.usri2_flags

                    RaiseEvent UserInfox(deez, comm, iflags, cdis)
                    TypeACount = TypeACount + 1
                    ' Len of the five-Integer structure is 20, so entries sit at bufPtr,
                    ' bufPtr+20, bufPtr+40 and so on.
                    mnmn = mnmn + Len(ServerInfo)


                Next

            End If
            ' The next page resumes after the last record read; on a failed call the loop still
            ' ends here because Result is not ERROR_MORE_DATA.
            li = ServerInfo.usri2_next_index

            ' A nonzero pointer converts to True, so only an allocated buffer is freed.
            If bufPtr Then NetAPIBufferFree(bufPtr)


        Loop While (Result = ERROR_MORE_DATA)

        If thefreeptr Then NetAPIBufferFree(thefreeptr)
        ' Returns the total over all pages.
        GetDomainDevices = TypeACount
        Exit Function

    End Function


    ''' <summary>
    ''' Lists user accounts through the ADSI WinNT provider, binding the container zdev names, and
    ''' raises UserInfoz for each user with zdev as the domain; returns the number of users found.
    ''' </summary>
    Public Function GetDomainUsersFast2(ByVal zdev As String) As Integer

        Dim u As Object = GetObject("WinNT://" & zdev)
        Dim p As ActiveDs.IADsUser
        Dim qqq(4) As String
        Dim usercount As Integer

        usercount = 0

        ' Binding enumerates every child object; the Class check keeps users and skips any other
        ' class.
        For Each o As ActiveDs.IADs In CType(u, System.Collections.IEnumerable)

            If o.Class = "User" Then
                p = CType(o, ActiveDs.IADsUser)
                usercount = usercount + 1
                qqq(1) = p.Name
                qqq(2) = p.Description
                qqq(3) = p.FullName
                qqq(4) = zdev
                Dim diss As Boolean
                ' AccountDisabled comes straight from the directory object, so no flag masking is
                ' needed here.
                diss = p.AccountDisabled
                RaiseEvent UserInfoz(qqq(1), qqq(2), qqq(3), qqq(4), diss)

            End If

        Next

        Return (usercount)

    End Function

    ''' <summary>
    ''' Pages through user accounts with the level-1 display query, raising UserInfoz for each and
    ''' returning the count; on any status other than success or more data it stores the status in
    ''' GDDError and returns 0.
    ''' </summary>
    Public Function GetDomainUsersFast(ByVal zdev As String) As Integer
        Dim bufPtr As Integer, strServer As String, ByThis As Byte(), lpBuff As Boolean()
        ReDim ByThis(512)
        ReDim lpBuff(2)
        Dim theptr As Integer
        Dim bufptr2 As Integer, entriesread As Integer, totalentries As Integer, thecount As Integer
        Dim thefreeptr As Integer
        Dim li As Integer
        Dim Result As Integer

        Dim TypeACount As Integer

        Dim theNetEnum As New CNetEnum

        Dim strArray(4) As String

        Dim crossx As Integer = 0
        Dim wValue As Boolean
        GDDError = 0


        Dim sServer As String

        Dim sPDCName As String, ssdev As String
        Dim tcount As Integer = 0

        ' With no double backslash anywhere, zdev is taken as a domain and its primary controller
        ' is queried; with one, zdev is the server itself, e.g. "\\SRV01" becomes "SRV01".
        If InStr(zdev, "\\") = 0 Then

            sPDCName = theNetEnum.GetPrimaryDC(zdev)

            theNetEnum = Nothing




            ' A null character is appended to the controller name before the prefix strip, so the
            ' name handed to the query ends in one.
            sServer = sPDCName & ControlChars.NullChar


            If InStr(sServer, "\\") = 1 Then
                sServer = Mid(sServer, 3, Len(sServer))
            End If
        Else

            sServer = zdev

            If InStr(sServer, "\\") = 1 Then
                sServer = Mid(sServer, 3, Len(sServer))
            End If

        End If

        thefreeptr = 0
        totalentries = -1
        entriesread = 0
        thecount = 0
        li = 0
        Dim mylimit As Integer
        mylimit = 1000
        Dim MMM As Integer
        Dim previndex As Integer
        Do
            ' Level 1 selects user records, laid out as NET_DISPLAY_USER.
            Result = NetQueryDisplayInformation(sServer, 1, li, mylimit, totalentries, _
            entriesread, bufPtr)
            If Result = NERR_SUCCESS Or Result = ERROR_MORE_DATA Then
                ' assign the Memory to your passed pointed variable


                Dim mnmn As Integer
                mnmn = bufPtr

                Dim UserPrivInfo As NET_DISPLAY_USER

                For thecount = 0 To entriesread - 1

                    ' assign the Memory to your passed pointed variable


                    TypeACount = TypeACount + 1

                    Dim ptr As New System.IntPtr(CInt(mnmn))
                    UserPrivInfo = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptr, GetType(NET_DISPLAY_USER)), NET_DISPLAY_USER)

                    ptr = New System.IntPtr(CInt(UserPrivInfo.usri1_name))
                    Dim strUserName As String = System.Runtime.InteropServices.Marshal.PtrToStringAuto(ptr)

                    ptr = New System.IntPtr(CInt(UserPrivInfo.usri1_comment))
                    ' string value call
                    Dim strUsercom As String = System.Runtime.InteropServices.Marshal.PtrToStringAuto(ptr)

                    ptr = New System.IntPtr(CInt(UserPrivInfo.usri1_full_name))
                    ' string value call
                    Dim strUserfullname As String = System.Runtime.InteropServices.Marshal.PtrToStringAuto(ptr)

                    strArray(1) = strUserName
                    strArray(2) = strUsercom
                    strArray(3) = strUserfullname
                    ' The domain field carries zdev exactly as passed, including any leading
                    ' backslashes.
                    strArray(4) = zdev

                    Dim cdis As Boolean
                    cdis = ((UserPrivInfo.usri1_flags And &H2) = &H2)
                    RaiseEvent UserInfoz(strArray(1), strArray(2), strArray(3), strArray(4), cdis)

                    crossx = crossx + 1
                    ptr = New System.IntPtr(CInt(mnmn))
                    ' Advances by 24 bytes, the size of the six-Integer structure.
                    mnmn = mnmn + Len(UserPrivInfo)


                Next


                ' UserPrivInfo holds the last record of this page, so its next index starts the
                ' following query.
                previndex = UserPrivInfo.usri1_next_index
                li = previndex


            Else
                ' Events already raised for earlier pages stand, but the return value is 0 rather
                ' than their count.
                GDDError = Result

                GetDomainUsersFast = 0
                Exit Function
            End If
            If bufPtr Then NetAPIBufferFree(bufPtr)


        Loop While (Result = ERROR_MORE_DATA)
        ' crossx and TypeACount rise together, so this is the number of UserInfoz events raised.
        GetDomainUsersFast = crossx

    End Function


End Class
