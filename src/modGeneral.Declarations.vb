' Holds the shared constants, globals and native declarations that the parameter handlers rely on.
' When a handler's Value accessor fails, its error path logs through gErrObj at level
' gWarningLevel. The passcode setter also copies the error number into lSetParamError, so a caller
' can learn why a write was refused after the setter returns without raising. The bit and shift
' helpers are bound by name to qpro32.dll, and CopyMemory to kernel32's RtlMoveMemory; each is
' resolved when it is first called.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports NET_DSCustomDialogs.clsEnums
Imports System.Xml
Imports NET_PDEZ200.clsEnum
Imports NET_MultiString.Multi_String
Imports System.Security.Cryptography


Module modGeneral


    Private Const mcMODULE_NAME As String = "modGeneral"

    '***************************************************************************
#Region "Private variables"
    '***************************************************************************

    '***************************************************************************
#End Region
    '***************************************************************************

#Region "Public Constants"
    '***************************************************************************
    Public Const SUCCESS As Short = 0
    '''Registry Keys and Values
    '**********************************************************/
    '* Intent:    REGISTRY KEYS AND VALUES
    '*            To reduce the exposure of a security hole,
    '*            hard-coded Registry "Key and Value names"
    '*            should not be used
    '*************************************************************/


    Public Const RPS_EXE = "RPS"
    ''' <summary>
    ''' Each extension keeps its leading dot, so it can be appended straight onto a base name.
    ''' </summary>
    Public Const MDB_EXT = ".mdb"
    Public Const XML_EXT = ".xml"
    Public Const DATABASE = "DATABASE"
    Public Const XML = "XML"
    ''' <summary>
    ''' These hold the literal tags, angle brackets included, so they can be matched or written as
    ''' raw text; each begin tag pairs with the end tag after it.
    ''' </summary>
    Public Const ItemsBeginTag As String = "<Items>"
    Public Const ItemsEndTag As String = "</Items>"
    Public Const PParmsBeginTag As String = "<PIFParms>"
    Public Const PParmsEndTag As String = "</PIFParms>"
    ''' <summary>
    ''' The shown code assigns this only in clsUserPasscode's error path, so after a successful
    ''' write it still holds whatever it held before.
    ''' </summary>
    Public lSetParamError As Integer

    '''************************************************************************
#End Region
    '***************************************************************************

#Region "Public Variables"
    '***************************************************************************
    Public gString As Object
    ''' <summary>
    ''' Every shown handler passes this as the last argument of gErrObj.Add, so it sets the level of
    ''' every logged parameter error.
    ''' </summary>
    Public gWarningLevel As Short
    Public gPifDefinitionFile As String

    ''' <summary>
    ''' Because this is typed Object under Option Strict Off, its Add, AddlText and LogError are
    ''' bound at run time, and it must be set before any handler's error path runs.
    ''' </summary>
    Public gErrObj As Object
    '***************************************************************************
#End Region
    '***************************************************************************


#Region "Conversion & Formatting Functions"

#Region "Data Conversion Functions - COMPABILITY with 16bit VB"

#Region "Bit Manipulation Functions"

	''' <summary>
	''' RtlMoveMemory copies numbytes bytes from source to dest.
	''' </summary>
	Public Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef dest As Object, ByRef source As Object, ByVal numbytes As Integer)
	''' <summary>
	''' A missing qpro32.dll or entry point surfaces as an exception at the first call, not when the
	''' module loads.
	''' </summary>
	Public Declare Function BitGet0 Lib "qpro32.dll" (ByRef flags As Object, ByVal bit As Integer) As Integer
	Public Declare Function BitGet1 Lib "qpro32.dll" (ByRef flags As Object, ByVal bit As Integer) As Integer
	Public Declare Function BitPack1 Lib "qpro32.dll" (ByRef flags As Object, ByVal bit As Integer, ByVal numbits As Integer, ByVal newbits As Integer) As Integer
	Public Declare Function BitPack0 Lib "qpro32.dll" (ByRef flags As Object, ByVal bit As Integer, ByVal numbits As Integer, ByVal newbits As Integer) As Integer
	Public Declare Function BitSet0 Lib "qpro32.dll" (ByRef flags As Object, ByVal bit As Integer, ByVal Bool As Integer) As Integer
	Public Declare Function BitSet1 Lib "qpro32.dll" (ByRef flags As Object, ByVal bit As Integer, ByVal Bool As Integer) As Integer
	Public Declare Function BitUnPack0 Lib "qpro32.dll" (ByRef flags As Object, ByVal bit As Integer, ByVal numbits As Integer) As Integer
	Public Declare Function BitUnPack1 Lib "qpro32.dll" (ByRef flags As Object, ByVal bit As Integer, ByVal numbits As Integer) As Integer
	Public Declare Function ShiftIL Lib "qpro32.dll" (ByVal Value As Short, ByVal numbits As Integer) As Integer
	Public Declare Function ShiftIR Lib "qpro32.dll" (ByVal Value As Short, ByVal numbits As Integer) As Integer
	Public Declare Function ShiftLL Lib "qpro32.dll" (ByVal Value As Integer, ByVal numbits As Integer) As Integer
	Public Declare Function ShiftLR Lib "qpro32.dll" (ByVal Value As Integer, ByVal numbits As Integer) As Integer
	Public Declare Function GetBit Lib "qpro32.dll" (ByVal flags As String, ByVal element As Integer) As Integer
	Public Declare Function Bin2Num Lib "qpro32.dll" (ByVal binary As String) As Integer
	Public Declare Function HiWord Lib "qpro32.dll" (ByVal LongInt As Integer) As Integer
	Public Declare Function LoWord Lib "qpro32.dll" (ByVal LongInt As Integer) As Integer
	Public Declare Function QInstrB Lib "qpro32.dll" (ByVal Start As Integer, ByVal Work As String, ByVal substr As String) As Integer
#End Region
#End Region

#End Region

End Module
