' Holds one panel's configuration as a byte image and exposes it through the IPifDef interface.
' Construction reads the layout from a definition source, either a DAO database or a
' comma-separated text file, into PifEqItems and PifParms. That layout covers the items, with
' their sub-item counts and sizes, and the parameters, with their positions, lengths and masks.
' LoadPIF then fills m_baPifData from a .dat file, converting a short old-format file first;
' GetParam, SetParam and the insert and extract calls read or change that one buffer through
' PegParm or modLocal. SavePIF compares the buffer with the file still on disk, records the
' changed sections and peg values in the buffer, and only then writes it back. Most methods catch
' their own errors, log them through gErrObj and return the error number instead of raising.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports NET_RpsTLB
Imports DAO
Imports System.IO
Imports System.Reflection
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' Implments a Pif file
''' </summary>
<ProgIdAttribute("clsPif_NET.clsPif")> _
Public Class clsPif
    Inherits NET_RpsTLB.IPifDef
    '
    ' Memeber variables
    '
    Private m_comparebyte() As Byte
    Private m_sName As String
    Private m_sVersion As String
    Private m_sDatFile As String
    Private m_sDefinitionFile As String
    ''' <summary>
    ''' Working image of the .dat file. Its upper bound is PifEqItems.Size, so it holds Size + 1
    ''' bytes, and the parameter reads and writes in this class all pass this buffer along.
    ''' </summary>
    Private m_baPifData() As Byte
    Private m_vPifContents As Object
    Private m_lPanelType As Integer
    Private m_sPanelName As String
    '
    ' Public members
    '
    Public PifEqItems As clsPItems
    Public PifParms As clsPParams
    Public PegParm As clsPegObj
    Public ZonePointNotes As Object
    '
    ' Methods implenting IPifDef
    '
    Public Overrides Property Name() As String
        Get
            ' Set from the executing assembly's name at construction; values given to the setter
            ' are ignored.
            Return m_sName
        End Get
        Set(ByVal Value As String)
            ' This is read-only
        End Set
    End Property
    Public Overrides Property Datfile() As String
        Get
            Return m_sDatFile
        End Get
        Set(ByVal Value As String)
            ' This is read only
        End Set
    End Property
    Public Overrides Property DefinitionFile() As String
        Get
            ' Copied from gPifDefinitionFile at construction; the setter ignores its value.
            Return m_sDefinitionFile
        End Get
        Set(ByVal Value As String)
            ' This is readonly
        End Set
    End Property
    Public Overrides Property Description() As String
        Get
        End Get
        Set(ByVal Value As String)
            ' This should be read-only
        End Set
    End Property
    ''' <summary>
    ''' PanelName and PanelType are the only properties here whose setters store the value; it is
    ''' kept and read back without any check.
    ''' </summary>
    Public Overrides Property PanelName() As String
        Get
            Return m_sPanelName
        End Get
        Set(ByVal Value As String)
            m_sPanelName = Value
        End Set
    End Property
    Public Overrides Property PanelType() As Integer
        Get
            Return m_lPanelType
        End Get
        Set(ByVal Value As Integer)
            m_lPanelType = Value
        End Set
    End Property
    Public Overrides Property Passcode() As String
        Get
            On Error GoTo ErrHandler
            ' The passcode is worked out by modLocal from this object. On failure the error is
            ' logged and the property returns Nothing, the default for an unassigned String
            ' result.
            Passcode = modLocal.Passcode(Me)
            Exit Property
Bye:
            On Error Resume Next
            Exit Property
ErrHandler:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "Passcode[Get]", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
                .Clear()
            End With
            Resume Bye
            Resume
        End Get
        Set(ByVal Value As String)
            Return
        End Set
    End Property
    Public Overrides Property PifContents() As Object
        Get
            On Error GoTo ErrHandler
            ' CopyArray hands back a copy, so callers cannot change m_baPifData through the
            ' returned array.
            PifContents = VB6.CopyArray(m_baPifData)
            Exit Property
Bye:
            On Error Resume Next
            Exit Property
ErrHandler:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "PifContents[Get]", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
                .Clear()
            End With
            Resume Bye
            Resume
        End Get
        Set(ByVal Value As Object)
            If IsReference(Value) = True And Not TypeOf Value Is String Then
            Else
            End If
        End Set
    End Property
    Public Overrides Property PifEq() As Object
        Get
            On Error GoTo ErrHandler
            ' Returns the live PifEqItems collection, not a copy; ComparePIF reads its Size
            ' through this property.
            PifEq = PifEqItems
Bye:
            On Error Resume Next
            Exit Property
ErrHandler:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "PifEq[Get]", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
                .Clear()
            End With
            Resume Bye
            Resume
        End Get
        Set(ByVal Value As Object)
            ' This is read-only
        End Set
    End Property
    Public Overrides Property Version() As String
        Get
            Return m_sVersion
        End Get
        Set(ByVal Value As String)
            ' This is readonly - use the constructor to set it
        End Set
    End Property
    Public Overrides Property PRSCheckCount() As Short
        Get
            ' Reports the fixed PRS_CHECK_COUNT constant; assignments are ignored.
            Return PRS_CHECK_COUNT
        End Get
        Set(ByVal Value As Short)
        End Set
    End Property
    ' Functionality

    '   Initializing functions

    Public Overrides Function PifInsert(ByRef ba As Array, ByRef Offset As Integer) As Integer
        On Error GoTo ErrHandler
        ' The caller's Array is taken as a Byte(), so it must hold bytes or the cast raises. It is
        ' assigned back to the ByRef argument afterwards so that a change made by modLocal reaches
        ' the caller; Offset is passed by reference as well.
        Dim ba_b() As Byte = ba
        PifInsert = modLocal.PifInsert(ba_b, m_baPifData, Offset)
        ba = ba_b

Bye:
        On Error Resume Next
        Exit Function
ErrHandler:
        PifInsert = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "PifInsert", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
            .Clear()
        End With
        Resume Bye
        Resume
    End Function
    Public Overrides Function PifExtract(ByRef ba As Array, ByRef Offset As Integer) As Integer
        On Error GoTo ErrHandler
        ' Same pattern as PifInsert, using modLocal.PifExtract with the same handling of ba and
        ' Offset.
        Dim ba_b() As Byte = ba
        PifExtract = modLocal.PifExtract(ba_b, m_baPifData, Offset)
        ba = ba_b

Bye:
        On Error Resume Next
        Exit Function
ErrHandler:
        PifExtract = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "PifExtract", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
            .Clear()
        End With
        Resume Bye
        Resume
    End Function

    Public Overrides Function LoadPIF(ByRef sDatFile As String) As Integer
        On Error GoTo ErrHandler
        ' A missing .dat file is first created as a copy of the EZ200DEF.dat template in the
        ' PifDataDir folder named in the registry, so a new panel starts from default data. If
        ' that copy fails, the error number is returned and nothing is loaded.
        If File.Exists(sDatFile) = False Then
            File.Copy(ReadFromRegistry(RPS_EXE, "SetUp", "PifDataDir", "") & "\EZ200DEF.dat", sDatFile)
        End If
        LoadPIF = LoadPifData(sDatFile)

Bye:
        On Error Resume Next
        Exit Function
ErrHandler:
        LoadPIF = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "LoadPIF", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
            .Clear()
        End With
        Resume Bye
        Resume
    End Function
    Public Overrides Function SavePIF(ByRef szFileName As String) As Integer
        Dim l_i As Short ' loop counter
        Dim l_j As Short ' loop counter
        Dim l_x As Integer ' return value from function calls
        Dim pParam As New clsPParam
        On Error GoTo ErrHandler
        '
        ' save byte #18 - system configuration
        '
        Dim aDeviceCode As Object
        ' ComparePIF must run before SavePifData because it compares the in-memory image with the
        ' bytes still in the file; after the write nothing would differ. Its result flags changed
        ' sections in elements 1 to 21.
        aDeviceCode = ComparePIF(szFileName)
        For l_i = 1 To 21
            ' A changed section l_i is recorded on sub-item l_i - 1 of item 51, with its flag as
            ' the value.
            If aDeviceCode(l_i) = True Then
                l_x = SetParam(51, l_i - 1, 1, aDeviceCode(l_i))

            End If
        Next
        '
        ' save Peg Parameters
        '
        For l_j = 1 To 8
            ' Peg values are read from item 8, sub-item 0, parameters 11 to 18. A value from 1 to
            ' 32 selects sub-item value - 1 of item 40, whose parameter 2 is set to the peg number
            ' l_j, and a zero value is skipped. For example, parameter 13 holding 5 gives l_j = 3
            ' and sets item 40, sub-item 4, parameter 2 to 3.
            pParam = PegParm.GetParameter(8, 0, 10 + l_j, m_baPifData, Me)
            If pParam.Value <> 0 And Not pParam.Value > 32 Then
                pParam = PegParm.SetParameter(40, pParam.Value - 1, 2, m_baPifData, Me, l_j)
            End If
        Next
        ' The write comes after the flag and peg updates above, so they are part of the saved
        ' file; the result is SavePifData's status.
        SavePIF = SavePifData(szFileName)

Bye:
        On Error Resume Next
        Exit Function
ErrHandler:
        SavePIF = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "SavePIF", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
            .Clear()
        End With
        Resume Bye
        Resume
    End Function

    '   Interrogation functions
    Public Overrides Function GetParam(ByRef i As Short, ByRef s As Short, ByRef p As Short, ByRef vValue As Object) As Integer
        Dim pParam As New clsPParam
        On Error GoTo ErrHandler

        ' A parameter number of 0 is never looked up. The caller receives the text ??? and a 0
        ' return, the same return as a successful read.
        If p = 0 Then
            pParam.Value = "???"
        Else
            pParam = PegParm.GetParameter(i, s, p, m_baPifData, Me)
        End If

        vValue = pParam.Value
        GetParam = 0

Bye:
        On Error Resume Next
        pParam = Nothing
        Exit Function

ErrHandler:
        GetParam = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "GetParam", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
            .Clear()
        End With
        Resume Bye
        Resume
    End Function
    '   Setting functions
    Public Overrides Function SetParam(ByRef i As Short, ByRef s As Short, ByRef p As Short, ByRef vNewValue As Object) As Integer
        Dim pParam As clsPParam
        On Error GoTo ErrHandler
        ' lSetParamError is shared state outside this class. It is reset here so that only a value
        ' left in it by this SetParameter call is returned, and a nonzero value is returned as the
        ' result even though no exception was raised.
        lSetParamError = 0
        pParam = PegParm.SetParameter(i, s, p, m_baPifData, Me, vNewValue)
        If lSetParamError <> 0 Then
            SetParam = lSetParamError
        Else
            SetParam = 0
        End If
        ' Entries queued in gErrObj during the call are cleared here, whatever lSetParamError
        ' held.
        If Not gErrObj Is Nothing Then gErrObj.Clear()
Bye:
        On Error Resume Next
        pParam = Nothing
        Exit Function

ErrHandler:
        SetParam = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "SetParam", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
            .Clear()
        End With
        Resume Bye
        Resume
    End Function
    '
    '
    '
    Public Overrides Function GetPOffset(ByRef i As Short, ByRef s As Short, ByRef p As Short, ByRef vValue As Object) As Integer
        Dim pParam As New clsPParam
        On Error GoTo ErrHandler
        ' Same lookup as GetParam, but it returns the parameter's offset field. A p of 0 gets no
        ' special case here and goes straight to GetParameter.
        pParam = PegParm.GetParameter(i, s, p, m_baPifData, Me)
        vValue = pParam.offset
        GetPOffset = 0
Bye:
        On Error Resume Next
        pParam = Nothing
        Exit Function

ErrHandler:
        GetPOffset = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "GetPOffset", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
            .Clear()
        End With
        Resume Bye
        Resume
    End Function
    '
    Public Overrides Function calcOffsetToParameter(ByRef i As Short, ByRef s As Short) As Integer
        On Error GoTo ErrHandler
        Dim pItem As clsPItem
        Dim indx As Short
        Dim Offset As Integer

        ' Items are looked up by their index as text ("0", "1", ...), and each item takes
        ' NofSubItems * SISize bytes. The start of item i is therefore the sum of the sizes of
        ' items 0 to i - 1, and sub-item s lies s * SISize further on. For example, if item 0 has
        ' 2 sub-items of 10 bytes and item 1 has 4-byte sub-items, then i = 1 and s = 2 give 20 +
        ' 8 = 28. A missing key raises, and the handler returns the partial sum reached so far.
        Offset = 0
        If i > 0 Then
            For indx = i - 1 To 0 Step -1
                pItem = PifEqItems.Item(CStr(indx))
                Offset = Offset + (pItem.NofSubItems * pItem.SISize)
            Next
        End If
        pItem = PifEqItems.Item(CStr(i))
        Offset = Offset + (pItem.SISize * s)
        calcOffsetToParameter = Offset
Bye:
        On Error Resume Next
        pItem = Nothing
        Exit Function
ErrHandler:
        calcOffsetToParameter = Offset
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "calcOffsetToParameter", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
            .Clear()
        End With
        Resume Bye
        Resume
    End Function
    ' -----------------------------------------------------------------------------------------------------------------------------------------
    '
    Public Overrides Function PRSCheck(ByRef CaseNo As Short, ByRef Page As Collection, ByRef Parameter As Collection, ByRef Item As Collection, ByRef Entry As Collection) As Integer
        ' Delegates to modLocal with the data buffer and this object. There is no error handler
        ' here, so any error goes to the caller.
        PRSCheck = modLocal.PRSCheck(m_baPifData, Me, CaseNo, Page, Parameter, Item, Entry)
    End Function
    '
    Public Overrides Sub Destroy()
        ' Clears the back reference that the constructor set, so PegParm no longer refers to this
        ' object.
        PegParm.Parent = Nothing
    End Sub
    '
    ' Local functions
    '
    Private Sub Class_Initialize_Renamed()
        On Error GoTo ErrHandler
        '
        ' Create an instance of PifEq
        ' 
        PifEqItems = New clsPItems
        PifParms = New clsPParams
        PegParm = New clsPegObj
        PegParm.Parent = Me
        InitApplicationVariables()
        m_sName = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
        ' The version string joins the file's major and minor parts with no separator, so file
        ' version 2.13 gives "213".
        m_sVersion = CStr(FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileMajorPart) &
                    CStr(FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileMinorPart)
        m_sDefinitionFile = gPifDefinitionFile
        Dim l_x As Integer
        ' The item list is loaded before the parameters, and a nonzero status from either is
        ' raised as ERR_LOADPIF or ERR_LOADPARAMS. The handler shows and logs it but does not
        ' rethrow, so the object is still created with whatever definitions were loaded.
        l_x = LoadPIFEq()
        If l_x <> 0 Then
            Err.Raise(ERR_LOADPIF)
        End If
        l_x = LoadPifParams()
        If l_x <> 0 Then
            Err.Raise(ERR_LOADPARAMS)
        End If

        If ZonePointNotes IsNot Nothing Then
            ZonePointNotes = Nothing
        End If
        ' ZonePointNotes is a late-bound COM object created by ProgID, and SavePifData calls its
        ' Save method after each write. If creation fails, the handler takes over and
        ' ZonePointNotes stays Nothing, which SavePifData checks for.
        ZonePointNotes = CreateObject("ZonePointNotes.Application")

Bye:
        On Error Resume Next
        Exit Sub
ErrHandler:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "Initialize", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
            .Clear()
        End With
        Resume Bye
        Resume
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
        On Error Resume Next
        '
        '
        PifEqItems = Nothing
        PifParms = Nothing
        PegParm = Nothing
        ZonePointNotes = Nothing
    End Sub
    Private Function LoadPIFEq() As Integer
        Dim db As Database
        Dim rs As Recordset
        Dim l_sKeyName As String
        Dim l_iItemNumber As Short
        Dim l_sItemName As String
        Dim l_iNumSi As Short
        Dim l_iSISize As Short
        On Error GoTo ErrHandler
        ' IMPORT_TYPE selects the source; only the branch for that value runs.
        Select Case IMPORT_TYPE
            Case DATABASE
                ' get the infomration from the definition database
                Dim sql As String
                ' Rows come from the Items table in ItemNumber order, and each row is added to
                ' PifEqItems. The "" & prefix turns a Null KeyName into an empty string, and
                ' DoEvents lets the window process messages during a long load.
                db = DAODBEngine_definst.OpenDatabase(gPifDefinitionFile & MDB_EXT)
                sql = "SELECT * FROM Items ORDER BY ItemNumber ASC"
                rs = db.OpenRecordset(sql)
                While Not rs.EOF
                    System.Windows.Forms.Application.DoEvents()
                    l_sKeyName = "" & rs.Fields("KeyName").Value
                    l_iItemNumber = rs.Fields("ItemNumber").Value
                    l_sItemName = rs.Fields("ItemName").Value
                    l_iNumSi = rs.Fields("NumSI").Value
                    l_iSISize = rs.Fields("SISize").Value
                    Call PifEqItems.Add(l_sKeyName, l_iItemNumber, l_sItemName, l_iNumSi, l_iSISize, 0)
                    rs.MoveNext()
                End While
            Case XML
                ' Get the infomration from the XML file
                Dim iFileNum As Short
                Dim szDelimeter As String
                Dim szToken As String
                ' get the items from the XML file
                iFileNum = FreeFile()
                szDelimeter = ","
                ' The definition file is read line by line, not parsed as XML. Lines are skipped
                ' until one equals ItemsBeginTag exactly, then each line up to the one whose
                ' trimmed text equals ItemsEndTag is split on commas. Fields 2 to 5 give the key
                ' name, item number, sub-item count and sub-item size. Reaching the end of the
                ' file before either tag raises an error, which sends control to the handler.
                FileOpen(iFileNum, gPifDefinitionFile & XML_EXT, OpenMode.Input)
                Do While szToken <> ItemsBeginTag
                    szToken = LineInput(iFileNum)
                Loop
                szToken = LineInput(iFileNum)
                Do While szToken.Trim <> ItemsEndTag
                    l_sKeyName = fieldx(szToken, 2, szDelimeter)
                    l_iItemNumber = fieldx(szToken, 3, szDelimeter)
                    l_iNumSi = fieldx(szToken, 4, szDelimeter)
                    l_iSISize = fieldx(szToken, 5, szDelimeter)
                    Call PifEqItems.Add(l_sKeyName, l_iItemNumber, l_sItemName, l_iNumSi, l_iSISize, 0)
                    szToken = LineInput(iFileNum)
                Loop
                FileClose(iFileNum)
        End Select
        LoadPIFEq = 0
Bye:
        On Error Resume Next
        ' The close calls run under Resume Next because on the text-file path rs and db were never
        ' opened.
        rs.Close()
        db.Close()
        rs = Nothing
        db = Nothing
        Exit Function

ErrHandler:
        LoadPIFEq = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "LoadPIFEq", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
        End With
        Resume Bye
        Resume
    End Function
    Private Function LoadPifParams() As Integer
        Dim db As Database
        Dim rs As Recordset
        Dim l_sKey As String
        Dim l_iItemID As Short
        Dim l_iParmNumber As Short
        Dim l_sParmName As String
        Dim l_iParmLength As Short
        Dim l_sMaskValue As String
        Dim l_iTypeID As Short
        Dim l_lStartPosition As Integer
        '
        On Error GoTo ErrHandler
        Select Case IMPORT_TYPE
            Case DATABASE
                Dim sql As String
                ' get the information from the definition database
                db = DAODBEngine_definst.OpenDatabase(gPifDefinitionFile & MDB_EXT)
                sql = "SELECT * FROM Items ORDER BY ItemID ASC, ParmNumber ASC"
                ' Each parameter row from the PifParms table is keyed as item ID and parameter
                ' number joined by a colon, for example "8:11", with -1 passed in the third
                ' position.
                rs = db.OpenRecordset("PifParms")
                While Not rs.EOF
                    System.Windows.Forms.Application.DoEvents()
                    l_iItemID = rs.Fields("ItemID").Value
                    l_iParmNumber = rs.Fields("ParmNumber").Value

                    l_sParmName = "" & rs.Fields("ParmName").Value
                    l_iTypeID = rs.Fields("ParmTypeId").Value
                    ' StartPosition is stored as hexadecimal text, so the &H prefix makes Val read
                    ' it in base 16: "1A" becomes 26.
                    l_lStartPosition = Val("&H" & rs.Fields("StartPosition").Value)
                    l_iParmLength = rs.Fields("ParmLength").Value
                    l_sMaskValue = "" & rs.Fields("Maskvalue").Value
                    l_sKey = VB6.Format(l_iItemID, "") & ":" & VB6.Format(l_iParmNumber, "")
                    Call PifParms.Add(l_sKey, l_iItemID, -1, l_iParmNumber, l_sParmName, l_iParmLength, l_sMaskValue, l_iTypeID, l_lStartPosition)
                    rs.MoveNext()
                End While
            Case XML
                ' get the information from the XML file
                Dim iFileNum As Short
                Dim szDelimeter As String
                Dim szToken As String
                ' get the parameters from the XML file
                iFileNum = FreeFile()
                szDelimeter = ","
                FileOpen(iFileNum, gPifDefinitionFile & XML_EXT, OpenMode.Input)
                ' Same line-by-line scan as in LoadPIFEq, this time between PParmsBeginTag and
                ' PParmsEndTag. Fields 3 to 8 supply the item ID, parameter number, type, hex
                ' start position, length and mask.
                Do While szToken <> PParmsBeginTag
                    szToken = LineInput(iFileNum)
                Loop
                szToken = LineInput(iFileNum)
                Do While szToken.Trim <> PParmsEndTag
                    l_iItemID = fieldx(szToken, 3, szDelimeter)
                    l_iParmNumber = fieldx(szToken, 4, szDelimeter)
                    l_iTypeID = fieldx(szToken, 5, szDelimeter)
                    l_lStartPosition = Val("&H" & fieldx(szToken, 6, szDelimeter))
                    l_iParmLength = fieldx(szToken, 7, szDelimeter)
                    l_sMaskValue = "" & fieldx(szToken, 8, szDelimeter)
                    l_sKey = VB6.Format(l_iItemID, "") & ":" & VB6.Format(l_iParmNumber, "")
                    Call PifParms.Add(l_sKey, l_iItemID, -1, l_iParmNumber, l_sParmName, l_iParmLength, l_sMaskValue, l_iTypeID, l_lStartPosition)
                    szToken = LineInput(iFileNum)
                Loop
                FileClose(iFileNum)
        End Select
        LoadPifParams = 0
Bye:
        On Error Resume Next
        rs.Close()
        db.Close()
        rs = Nothing
        db = Nothing
        Exit Function

ErrHandler:
        LoadPifParams = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "LoadPifParams", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
        End With
        Resume Bye
        Resume
    End Function
    '
    Private Function LoadPifData(ByRef szFn As String) As Integer
        On Error GoTo ErrHandler
        ' The old-format check must come before the ReDim below. ConvertDATFile uses m_baPifData
        ' as its read buffer and rewrites the file, and the buffer is then resized and refilled
        ' from the converted file.
        CheckVBDATFile(szFn)
        ReDim m_baPifData(PifEqItems.Size)
        '
        ' Open the .dat file and put the data into this object
        '
        Dim hFileHandle As Short
        hFileHandle = FreeFile()
        FileOpen(hFileHandle, szFn, OpenMode.Binary, OpenAccess.Read)
        FileGet(hFileHandle, m_baPifData, , False, False)
        ' m_sDatFile is only updated once the read has succeeded.
        m_sDatFile = szFn
        LoadPifData = 0

Bye:
        On Error Resume Next
        FileClose(hFileHandle)
        Exit Function

ErrHandler:
        LoadPifData = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "LoadPifData", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
        End With
        Resume Bye
        Resume
    End Function
    '
    Private Function SavePifData(ByRef szFn As String) As Integer
        Dim hFile As Short
        On Error GoTo ErrHandler
        hFile = FreeFile()
        FileOpen(hFile, szFn, OpenMode.Binary, OpenAccess.ReadWrite)
        ' FilePut writes the whole buffer from the first byte of the file; if the file is longer
        ' than the buffer, the bytes past its end keep their old values. The notes object is saved
        ' in the same step, after the data.
        FilePut(hFile, m_baPifData)
        If ZonePointNotes IsNot Nothing Then
            ZonePointNotes.Save()
        End If
        SavePifData = 0
Bye:
        On Error Resume Next
        FileClose(hFile)
        Exit Function

ErrHandler:
        SavePifData = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "SavePifData", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
        End With
        Resume Bye
        Resume
    End Function
    '
    Public Function ComparePIF(ByRef sDatFile As String) As Object
        Dim hFile As Short
        Dim i As Short
        Dim k As Short
        Dim bDlgRtn(21) As Boolean
        On Error GoTo ErrHandler
        hFile = FreeFile()
        FileOpen(hFile, sDatFile, OpenMode.Binary, OpenAccess.ReadWrite)
        ' The file's contents are read into m_comparebyte, sized like m_baPifData from PifEq.Size,
        ' so the two buffers can be compared byte by byte.
        ReDim m_comparebyte(PifEq.Size)
        FileGet(hFile, m_comparebyte, , False, False)
        ' Section 1 is compared from byte 23 up to DEFAULT_BLKSIZE - 1, and bytes 0 to 22 are
        ' never compared. Element 0 of the result stays False, so callers use indices 1 to 21.
        k = 23
        Do While k <= DEFAULT_BLKSIZE - 1
            If m_baPifData(k) <> m_comparebyte(k) Then
                bDlgRtn(1) = True
                ' Once a difference is found the rest of the section is skipped. k is left at the
                ' next section's first byte, where the loop also ends when nothing differs.
                k = DEFAULT_BLKSIZE
                Exit Do
            End If
            k = k + 1
        Loop
        ' Sections 2..20 are blocks of DEFAULT_BLKSIZE (195) bytes ending at i * 195 - 1. For
        ' example, section 2 ends at byte 389 and section 20 at byte 3899.
        For i = 2 To 20
            Dim iLimit As Short
            iLimit = i * DEFAULT_BLKSIZE - 1
            Do While k <= iLimit
                If m_baPifData(k) <> m_comparebyte(k) Then
                    bDlgRtn(i) = True
                    k = i * DEFAULT_BLKSIZE
                    Exit Do
                End If
                k = k + 1
            Loop
        Next i
        Dim iLimit2 As Short
        ' Section 21 covers the LAST_BLKSIZE (196) bytes from the point where section 20 stopped.
        iLimit2 = k + LAST_BLKSIZE - 1
        ' After the section-20 loop, k is 20 * DEFAULT_BLKSIZE = 3900 whether or not a difference
        ' was found, so section 21 runs from 3900 to 4095.
        Do While k <= iLimit2
            If m_baPifData(k) <> m_comparebyte(k) Then
                bDlgRtn(21) = True
                Exit Do
            End If
            k = k + 1
        Loop
        ' The result is returned as a copy of the Boolean array. On failure the handler returns
        ' the error number instead; indexing that in SavePIF raises, and SavePIF then returns
        ' through its own handler.
        ComparePIF = VB6.CopyArray(bDlgRtn)

Bye:
        On Error Resume Next
        FileClose(hFile)
        Exit Function

ErrHandler:
        ComparePIF = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "SavePifData", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
        End With
        Resume Bye
        Resume
    End Function

    Private Sub CheckVBDATFile(ByVal szFn As String)
        Dim iFileNum As Short
        Dim iCorrectLength As Integer
        ' A file of at most 9014 bytes is taken to be the old format and converted in place, and a
        ' longer file is left as it is. The open file number is passed on so the conversion reads
        ' and writes through the same handle, which is closed here afterwards.
        iCorrectLength = 9014

        On Error GoTo ErrHandler

        iFileNum = FreeFile()
        FileOpen(iFileNum, szFn, OpenMode.Binary, OpenAccess.ReadWrite)

        If Not LOF(iFileNum) > iCorrectLength Then
            'Old-format file - convert it
            Call ConvertDATFile(szFn, iFileNum)
        End If

Bye:
        On Error Resume Next
        FileClose(iFileNum)
        Exit Sub

ErrHandler:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "CheckVBDATFile", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
        End With
        Resume Bye
        Resume
    End Sub
    '  Converts the old-format data in the open file and writes it back to the same file
    Private Function ConvertDATFile(ByVal szFn As String, ByRef iFileNum As Short)
        Dim bTemp() As Byte ' byte array to hold the old dat file
        Dim iPosn As Integer ' current position in the .dat file
        Dim iCounter As Integer
        Dim iCorrectLength As Integer
        Dim iBitMove As Integer
        iBitMove = 0
        iCounter = 1
        ' The old image is read into m_baPifData with upper bound 8430 (8431 bytes) from the start
        ' of the already open file. bTemp receives the new layout, so its upper bound must be at
        ' least 12462, the last index written below.
        iCorrectLength = 8430
        ReDim bTemp(PifEqItems.Size)

        On Error GoTo ErrHandler

        ReDim m_baPifData(iCorrectLength) ' index from 0
        FileGet(iFileNum, m_baPifData)

        '  save the front portion, (sections 0 & 1) -- no change
        For iPosn = 0 To 4095
            ' Bytes 0 to 4095 keep their positions.
            bTemp(iPosn) = m_baPifData(iPosn)
        Next

        ' Now insert an extra 0 byte before each byte
        For iPosn = 4096 To 6175
            ' Bytes 4096 to 6175 form 32 groups of 65. In each group the first 64 bytes are
            ' widened to two bytes, a zero and then the old value, while the 65th is copied once
            ' without a zero, so each group grows to 129 bytes; iBitMove counts the unpadded bytes
            ' already placed. For example, 4096 goes to 4097 after a zero at 4096, 4160 (the first
            ' group's 65th byte) goes to 4224, and 4161 goes to 4226 after a zero at 4225. This
            ' range ends at new index 8223.
            If iPosn = (4095 + 65 * iCounter) Then
                bTemp(4095 + 129 * iCounter) = m_baPifData(iPosn)
                iCounter = iCounter + 1
                iBitMove = iBitMove + 1
            Else
                bTemp(4096 + 2 * (iPosn - 4096) - iBitMove) = 0
                bTemp(4097 + 2 * (iPosn - 4096) - iBitMove) = m_baPifData(iPosn)
            End If
        Next

        For iPosn = 6176 To 8159
            ' Bytes 6176 to 8159 are all widened, so they fill 8224 to 12191 right after the
            ' previous range; for example, 6176 lands at 8225 behind a zero at 8224.
            bTemp(8224 + 2 * (iPosn - 6176)) = 0
            bTemp(8225 + 2 * (iPosn - 6176)) = m_baPifData(iPosn)
        Next

        '  the last 271 bytes are unchanged
        For iPosn = 8160 To 8430
            ' These bytes shift by 4032, the combined growth of the two widened ranges (2048 +
            ' 1984), so the last one lands at 12462.
            bTemp(iPosn + 4032) = m_baPifData(iPosn)
        Next

        'Put the data back into the file
        FilePut(iFileNum, bTemp, 1)

Bye:
        On Error Resume Next
        Exit Function
ErrHandler:
        ConvertDATFile = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "ConvertDATFile", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
        End With
        Resume Bye
        Resume
    End Function

End Class
