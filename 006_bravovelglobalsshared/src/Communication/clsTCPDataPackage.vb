' Bundles one message for the TCP link: a package type, source and destination strings, a message
' ID, and a command, string parameter, arbitrary object payload, numeric result and handled flag.
' Each constructor first resets every field through mClearData, then fills in whatever it was
' given. The message ID comes from one of three places: a new Guid, a Guid passed in, or a Guid
' parsed from a string. gCopy builds a package that reuses the same ID, so an answer can be
' matched to the message it replies to.
Namespace Communication
    ''' <summary>
    ''' Serializers that honour this attribute will also need whatever object sits in moObject to be
    ''' serializable.
    ''' </summary>
    <Serializable()> Public Class clsTCPDataPackage
        Private mnTPCDataPackageType As TCPDataPackageType
        Private msDestination As String
        Private msSource As String
        Private moMessageID As Guid
        Private mnCommand As Int32
        Private msParameter As String
        Private moObject As Object
        ''' <summary>
        ''' No constructor sets this or mbHandled. They hold 0 and False until a caller assigns
        ''' them, and gCopy carries them into the copy.
        ''' </summary>
        Private mnResult As Int32
        Private mbHandled As Boolean


        Public Sub New(ByVal nDataPackageType As TCPDataPackageType)
            ' Running mClearData first means fields a constructor does not set read back as empty
            ' strings rather than Nothing, for example sParameter here.
            mClearData()
            moMessageID = Guid.NewGuid
            mnTPCDataPackageType = nDataPackageType
        End Sub

        Public Sub New(ByVal nDataPackageType As TCPDataPackageType, ByVal sSrc As String, ByVal sDest As String)
            mClearData()
            moMessageID = Guid.NewGuid
            mnTPCDataPackageType = nDataPackageType
            msSource = sSrc
            msDestination = sDest
        End Sub

        Public Sub New(ByVal nDataPackageType As TCPDataPackageType, ByVal sSrc As String, ByVal sDest As String, ByVal oMessageID As Guid)
            mClearData()
            moMessageID = oMessageID
            mnTPCDataPackageType = nDataPackageType
            msSource = sSrc
            msDestination = sDest
        End Sub

        Public Sub New(ByVal nDataPackageType As TCPDataPackageType, ByVal sSrc As String, ByVal sDest As String, ByVal sMessageID As String)
            mClearData()
            ' The Guid string constructor parses the text. Text that is not a valid Guid, or
            ' Nothing, throws, and no package is created.
            moMessageID = New Guid(sMessageID)
            mnTPCDataPackageType = nDataPackageType
            msSource = sSrc
            msDestination = sDest
        End Sub

        Public Sub New(ByVal nDataPackageType As TCPDataPackageType, ByVal sSrc As String, ByVal sDest As String, ByVal nCmd As Int32, ByVal sParam As String, ByVal oObj As Object)
            mClearData()
            ' A new ID is created here, so this package cannot be linked to an earlier message.
            moMessageID = Guid.NewGuid
            mnTPCDataPackageType = nDataPackageType
            msSource = sSrc
            msDestination = sDest
            mnCommand = nCmd
            msParameter = sParam
            moObject = oObj
        End Sub

        Public Sub New(ByVal nDataPackageType As TCPDataPackageType, ByVal sSrc As String, ByVal sDest As String, ByVal oMessageID As Guid, ByVal nCmd As Int32, ByVal sParam As String, ByVal oObj As Object)
            mClearData()
            ' Taking the ID from the caller lets a reply carry the same ID as the request it
            ' answers.
            moMessageID = oMessageID
            mnTPCDataPackageType = nDataPackageType
            msSource = sSrc
            msDestination = sDest
            mnCommand = nCmd
            msParameter = sParam
            moObject = oObj
        End Sub

        Public Sub New(ByVal nDataPackageType As TCPDataPackageType, ByVal sSrc As String, ByVal sDest As String, ByVal sMessageID As String, ByVal nCmd As Int32, ByVal sParam As String, ByVal oObj As Object)
            mClearData()
            moMessageID = New Guid(sMessageID)
            mnTPCDataPackageType = nDataPackageType
            msSource = sSrc
            msDestination = sDest
            mnCommand = nCmd
            msParameter = sParam
            moObject = oObj
        End Sub

        Public ReadOnly Property oMessageID As Guid
            Get
                Return moMessageID
            End Get

        End Property

        ''' <summary>
        ''' Returns the Guid's default text form, which the string-ID constructors can parse back
        ''' into the same Guid.
        ''' </summary>
        Public ReadOnly Property sMessageID As String
            Get
                Return moMessageID.ToString
            End Get

        End Property


        Public Property nResult As Int32
            Get
                Return mnResult
            End Get
            Set(value As Int32)
                mnResult = value
            End Set
        End Property


        Public Property bHandled As Boolean
            Get
                Return mbHandled
            End Get
            Set(value As Boolean)
                mbHandled = value
            End Set
        End Property


        Public Property nTPCDataPackageType As TCPDataPackageType
            Get
                Return mnTPCDataPackageType
            End Get
            Set(value As TCPDataPackageType)
                mnTPCDataPackageType = value
            End Set
        End Property

        Public Property sDestination As String
            Get
                Return msDestination
            End Get
            Set(value As String)
                msDestination = value
            End Set
        End Property

        Public Property sSource As String
            Get
                Return msSource
            End Get
            Set(value As String)
                msSource = value
            End Set
        End Property

        Public Property nCommand As Int32
            Get
                Return mnCommand
            End Get
            Set(value As Int32)
                mnCommand = value
            End Set
        End Property

        Public Property sParameter As String
            Get
                Return msParameter
            End Get
            Set(value As String)
                msParameter = value
            End Set
        End Property

        Public Property oObject As Object
            Get
                Return moObject
            End Get
            Set(value As Object)
                moObject = value
            End Set
        End Property

        ''' <summary>
        ''' Copy's data from one data package to a new one of the same message. This function should be used when sending an answer.
        ''' </summary>
        ''' <param name="nDataPackageType"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function gCopy(ByVal nDataPackageType As TCPDataPackageType) As clsTCPDataPackage
            ' Source and destination are copied as they are, not swapped. A copy of a package from
            ' "A" to "B" with a given ID still runs from "A" to "B" with that same ID, and only
            ' the package type changes.
            Dim oDataPackage As New clsTCPDataPackage(nDataPackageType, msSource, msDestination, moMessageID)
            With oDataPackage
                .nCommand = mnCommand
                .nResult = mnResult
                .sParameter = msParameter
                ' Only the reference is copied, so the original and the copy share one payload
                ' object, and changes made through either one show in both.
                .oObject = moObject
                .bHandled = mbHandled
            End With
            Return oDataPackage
        End Function

        Private Sub mClearData()
            msDestination = ""
            msSource = ""
            ' Every constructor overwrites this reset ID straight after mClearData runs. Assigning
            ' Nothing to mnCommand and mnResult below sets them to 0.
            moMessageID = Nothing
            mbHandled = False
            mnCommand = Nothing
            mnResult = Nothing
            msParameter = ""
            moObject = Nothing
        End Sub

    End Class


End Namespace
