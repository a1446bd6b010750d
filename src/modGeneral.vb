' Holds the application's shared globals and small helpers: InitApplicationVariables creates the
' string and error objects and reads the warning level and PIF definition path from the registry,
' writing defaults back when they are absent. The other routines' error handlers report through
' gErrObj, so InitApplicationVariables is expected to run before them. TranslateSecurity rebuilds
' a keyed collection of security entries from a four-element array, the string getters create
' gString on demand if it is still Nothing, and ReplaceVariable substitutes every %name% token in
' a text.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Module modGeneral
	
	'------------------------------------------------------------------------------------------
	' Module Name: modGeneral
	'------------------------------------------------------------------------------------------
	Private Const mcMODULE_NAME As String = "modGeneral"
	''' <summary>
	''' Return code meaning no error; InitApplicationVariables otherwise returns the error number.
	''' </summary>
	Public Const SUCCESS As Short = 0
	''' <summary>
	''' Application name passed to every registry read and write below.
	''' </summary>
	Public Const RPS_EXE As String = "RPS"
	
	'Windows API Functions
	Public Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef dest As Object, ByRef source As Object, ByVal numbytes As Integer)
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
	
	Public Const MDB_EXT As String = ".mdb"
	Public Const XML_EXT As String = ".xml"
	Public Const DATABASE As String = "DATABASE"
	Public Const XML As String = "XML"
	
	Public Const ItemsBeginTag As String = "<Items>"
	Public Const ItemsEndTag As String = "</Items>"
	
	Public Const PParmsBeginTag As String = "<PIFParms>"
	Public Const PParmsEndTag As String = "</PIFParms>"
	
	Public lSetParamError As Integer 'Local copy
	''' <summary>
	''' Multi-string object set by InitApplicationVariables, or created by ProgID on first use in
	''' GetMultiString or GetSpecialString.
	''' </summary>
	Public gString As Object
	Public gWarningLevel As Short
	Public gPifDefinitionFile As String
	
	'Global Class Modules
	Public gErrObj As Object
	
	Public Function InitApplicationVariables() As Integer
		On Error GoTo ErrorHandler
		
		gString = New NET_MultiString.clsMultiString
		
		' The default "-1" only comes back when no value is stored, and it marks the first run.
		gWarningLevel = CShort(modRegistry.ReadFromRegistry(RPS_EXE, "Setup", "WarningLevel", "-1"))
		If gWarningLevel = -1 Then
			' Stores 5 so that later runs read it instead of the default.
			Call modRegistry.WriteToRegistry(RPS_EXE, "Setup", "WarningLevel", "5")
			gWarningLevel = 5
		End If
		gPifDefinitionFile = modRegistry.ReadFromRegistry(RPS_EXE, "Setup", "RPSPath", "") & "\" & modLocal.PifFileName
		' A missing RPSPath leaves only the separator and the file name.
		If gPifDefinitionFile = "\" & modLocal.PifFileName Then
			' Writes the fallback path so later runs find it in the registry.
			Call modRegistry.WriteToRegistry(RPS_EXE, "Setup", modLocal.PifRegistryName, "C:\RPS\" & PifFileName)
			gPifDefinitionFile = "C:\RPS\" & modLocal.PifFileName
		End If
		
		'Set references to the App Global Class Modules
		gErrObj = New ErrorObject.clsErrorObject
		gErrObj.AppName = GetEXEName()
		gErrObj.AppVersion = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileMajorPart.ToString() & "." &
		FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileMinorPart.ToString() & "." &
		FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).FileBuildPart.ToString()
		gErrObj.WarningLevel = gWarningLevel
		gErrObj.AppErrorFile = "Pif.err"
		gErrObj.FileSection = "Pif"
		
		InitApplicationVariables = SUCCESS
		
ExitFunction:
		On Error Resume Next
		Exit Function
		
ErrorHandler: 
		' Callers compare this against SUCCESS; any nonzero value is the error that stopped setup.
		InitApplicationVariables = Err.Number
		
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "InitApplicationVariables", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
		End With
		Resume ExitFunction
		Resume
	End Function
	
	Public Sub TranslateSecurity(ByRef varSecurityLevels As Object, ByRef colSecurityLevels As Collection)
		Dim recordcount As Short
		Dim Delimiter As String
		Dim asecurityLevel As NET_RpsTLB.ISecurity
		Dim idex As Short
		On Error GoTo ErrorHandler
		' Empties the caller's collection in place by removing the first item until none remain,
		' so stale entries never survive a call.
		While colSecurityLevels.Count > 0
			colSecurityLevels.Remove(1)
		End While
		
		' When no array is passed, the collection is left empty.
		If Not IsNothing(varSecurityLevels) Then
			Delimiter = Chr(16)
			' Element 1 holds the property names separated by Chr(16), and its field count sets
			' how many entries follow; elements 2 and 3 are read at the same positions.
			recordcount = FieldCount(CStr(varSecurityLevels(1)), Delimiter)
			asecurityLevel = New NET_RpsTLB.ISecurity
			With asecurityLevel
				.PropertyName = "AuthorityLevel"
				' Element 0 is a single level used as both the view and the edit level of the
				' AuthorityLevel entry.
				.ViewLevel = varSecurityLevels(0)
				.EditLevel = varSecurityLevels(0)
			End With
			colSecurityLevels.Add(Item:=asecurityLevel, Key:=asecurityLevel.PropertyName)
			
			' For example, names "A" & Chr(16) & "B" with view levels "1" & Chr(16) & "2" give two
			' entries, A viewing at 1 and B at 2; fieldx positions are 1-based, hence idex + 1.
			For idex = 0 To recordcount - 1
				asecurityLevel = New NET_RpsTLB.ISecurity
				With asecurityLevel
					.PropertyName = Trim(fieldx(CStr(varSecurityLevels(1)), idex + 1, Delimiter))
					.ViewLevel = CShort(fieldx(CStr(varSecurityLevels(2)), idex + 1, Delimiter))
					.EditLevel = CShort(fieldx(CStr(varSecurityLevels(3)), idex + 1, Delimiter))
				End With
				' Keys are the trimmed names, so a repeated name, or one equal to AuthorityLevel,
				' makes Add raise an error; the handler then leaves the collection holding only
				' the entries added so far.
				colSecurityLevels.Add(Item:=asecurityLevel, Key:=asecurityLevel.PropertyName)
			Next
		End If
		
ExitSub:
		On Error Resume Next
		asecurityLevel = Nothing
		Exit Sub
		
ErrorHandler:
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "TranslateSecurity()", , , , , gWarningLevel)
			.AddlText = ""
			.MsgBox_Renamed()
			.LogError()
		End With
		Resume ExitSub
		Resume
	End Sub
	
	
	''' <summary>
	''' The name of this component, as App.EXEName gave it.
	''' </summary>
	Public Function GetEXEName() As String
		GetEXEName = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
	End Function
	
	Public Function GetMultiString(ByVal Index As Short) As String
		
		On Error GoTo ErrorHandler
		
		' The CreateObject fallback covers calls made before InitApplicationVariables has set
		' gString.
		If gString Is Nothing Then gString = CreateObject("NET_MultiString.clsMultiString")
		If Not gString Is Nothing Then
			' If the object cannot be created or the lookup fails, the handler only logs the
			' error, without a message box, and the function returns Nothing.
			GetMultiString = gString.GetMultiStringPD(Index)
		End If
		
ExitFunction:
		On Error Resume Next
		Exit Function
		
ErrorHandler:
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "GetMultiString()", , , , , gWarningLevel)
			.AddlText = ""
			.LogError()
		End With
		Resume ExitFunction
		Resume
	End Function
	
	
	Public Function GetSpecialString(ByVal Index As Short) As String
		
		On Error GoTo ErrorHandler
		
		If gString Is Nothing Then gString = CreateObject("NET_MultiString.clsMultiString")
		If Not gString Is Nothing Then
			' Works the same way as GetMultiString but goes through the object's SPECIAL lookup.
			GetSpecialString = gString.GetMultiStringSPECIAL(Index)
		End If
		
ExitFunction:
		On Error Resume Next
		Exit Function
		
ErrorHandler:
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "GetSpecialString()", , , , , gWarningLevel)
			.AddlText = ""
			.LogError()
		End With
		Resume ExitFunction
		Resume
	End Function
	
	
	Public Function ReplaceVariable(ByVal Text As String, ByVal VariableName As String, ByVal VariableValue As String) As String
		
		Dim l_Text As String
		Dim l_iElement As Short
		Dim l_NewText As String
		
		
		On Error GoTo ErrorHandler
		
		l_Text = Text
		
		Do 
			
			' Replaces every occurrence by searching again after each replacement until none is
			' found. For example, "Hi %NAME%!" with NAME = "Bob" matches at 4, keeps "Hi ", and
			' resumes at 4 + 4 + 2 = 10, giving "Hi Bob!".
			l_iElement = InStr(l_Text, "%" & VariableName & "%")
			If l_iElement > 0 Then
				' The + 2 skips the two percent signs around the name.
				l_NewText = Mid(l_Text, 1, l_iElement - 1) & VariableValue & Mid(l_Text, l_iElement + Len(VariableName) + 2)
				l_Text = l_NewText
			End If
			
		Loop While l_iElement > 0
		
		ReplaceVariable = l_Text
		
ExitFunction:
		On Error Resume Next
		Exit Function
		
		
ErrorHandler: 
		
		' On any error, including a match position too large for the Short variable, the unchanged
		' input text is returned.
		ReplaceVariable = Text
		
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "ReplaceVariable()", , , , , gWarningLevel)
			.AddlText = ""
			.LogError()
			' Unlike the other handlers, this one clears the error object after logging, and it
			' shows no message box.
			.Clear()
		End With
		Resume ExitFunction
		Resume
		
	End Function
End Module
