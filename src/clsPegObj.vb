Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' Exposed to COM under this ProgId. Renaming the ProgId changes the name COM clients must create.
''' </summary>
<System.Runtime.InteropServices.ProgId("clsPegObj_NET.clsPegObj")> _
Public Class clsPegObj
	
	Private m_ItemNo As Short
	Private m_SubItemNo As Short
	Private m_ParamNo As Short
	Private m_Value As Object
	
	Private m_Offset As Integer ' Offset is a byte offset delta from the start of the record
	
	Private ThisParam As clsPParam
	
	' Each instance of this class will know what Pifrecord object created it, if any.
	' If the object was created as an item (PifEqItem) in the PifRecord, then Parent will be nothing.
	Public Parent As clsPif

	Public Function GetParameter(ByRef iItemNo As Short, ByRef iSubItemNo As Short, ByRef iParamNo As Short, ByRef PifData() As Byte, ByRef pif As clsPif) As clsPParam
		' On any error, the error number is logged and the function returns what was assigned
		' before the failure, usually Nothing.
		On Error GoTo ErrHand
		
		ThisParam = New clsPParam
		
		Parent = pif
		
		m_ItemNo = iItemNo
		m_SubItemNo = iSubItemNo
		m_ParamNo = iParamNo
		
		' Key is "item:param", for example "2:6". The sub-item is not part of the key, so every
		' sub-item shares one parameter definition and SubItemNo is stamped on it for each call.
		Dim ParamKey As String = VB6.Format(iItemNo) & ":" & VB6.Format(iParamNo)
		ThisParam = pif.PifParms(ParamKey)
		If Not ThisParam Is Nothing Then
			ThisParam.SubItemNo = iSubItemNo
			' Absolute byte position is the item's record offset plus this sub-item's block plus
			' the parameter's position in it. For example, with item offset 100, SISize 20,
			' sub-item 3 and Position 4, it is 100 + 60 + 4 = 164.
			ThisParam.offset = Me.offset + ThisParam.Position
			' Must come after ThisParam and its offset are set, because Value picks the decoder
			' from ThisParam.ParamType and reads at that offset.
			ThisParam.Value = Me.Value(PifData, pif)
			
			GetParameter = ThisParam
			
			' Call this just in case
			Call GetParamSpecial(iItemNo, iSubItemNo, iParamNo, PifData, pif)
			'*********************************************************************************************
			' Make sure there's no val set to offset
			' Else you'll see, unexpected results.. e.g. If you get a parameter object then set
			' a value then get an additional parameter object, it'll not change the val contained
			' in the PifData b/c the paramater Val points to the same PifData. When you set it
			' the set is basically passed to the Pifdata and now both paramters Val points
			' to the *source* not the destination
			'*********************************************************************************************
		End If
ResumeHere: 
		On Error Resume Next
		' The caller keeps the returned object, but the Parameter property returns Nothing once
		' this call ends.
		ThisParam = Nothing
		Exit Function
		
ErrHand: 
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPegObj", "GetParameter", , , , , gWarningLevel)
			.AddlText = ""
			.LogError()
		End With
		Resume ResumeHere
		Resume
	End Function
	
	''' <summary>
	''' The mirror of GetParameter: finds the parameter, computes its offset and writes vNewValue
	''' through the handler for its type. Returns the parameter, or Nothing when it is not defined.
	''' </summary>
	Public Function SetParameter(ByRef iItemNo As Short, ByRef iSubItemNo As Short, ByRef iParamNo As Short, ByRef PifData() As Byte, ByRef pif As clsPif, ByRef vNewValue As Object) As clsPParam
		On Error GoTo ErrHand
		
		Dim CurrParam As _IParamType
		
		Parent = pif
		
		m_ItemNo = iItemNo
		m_SubItemNo = iSubItemNo
		m_ParamNo = iParamNo
		
		ThisParam = pif.PifParms(VB6.Format(iItemNo) & ":" & VB6.Format(iParamNo))
		If Not ThisParam Is Nothing Then
			ThisParam.SubItemNo = iSubItemNo
			ThisParam.offset = Me.offset + ThisParam.Position
			CurrParam = LetCurrParam(ThisParam.ParamType)
			If Not CurrParam Is Nothing Then
				CurrParam.Value(ThisParam, PifData, pif) = vNewValue
			End If
			
			SetParameter = ThisParam
			
			Call SetParamSpecial(iItemNo, iSubItemNo, iParamNo, PifData, pif, vNewValue)
		End If
ResumeHere: 
		On Error Resume Next
		ThisParam = Nothing
		CurrParam = Nothing
		Exit Function
		
ErrHand: 
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPegObj", "SetParameter", , , , , gWarningLevel)
			.AddlText = ""
			.LogError()
		End With
		Resume ResumeHere
		Resume
	End Function
	
	Public Function GetParameterValue(ByRef iItemNo As Short, ByRef iSubItemNo As Short, ByRef iParamNo As Short, ByRef PifData() As Byte, ByRef pif As clsPif) As Object
		Dim ThisParam As New clsPParam
		
		On Error GoTo ErrHand
		
		ThisParam = GetParameter(iItemNo, iSubItemNo, iParamNo, PifData, pif)
		
		If Not ThisParam Is Nothing Then
			GetParameterValue = ThisParam.Value
		End If
ResumeHere: 
		On Error Resume Next
		ThisParam = Nothing
		Exit Function
		
ErrHand: 
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPegObj", "GetParameterValue", , , , , gWarningLevel)
			.AddlText = ""
			.LogError()
		End With
		Resume ResumeHere
		Resume
	End Function
	
	Public Function SetParameterValue(ByRef iItemNo As Short, ByRef iSubItemNo As Short, ByRef iParamNo As Short, ByRef pif As clsPif, ByRef vNewValue As Object) As Object
		On Error GoTo ErrHand
		
		Dim ThisParam As New clsPParam
		
		ThisParam.Value = vNewValue
ResumeHere: 
		On Error Resume Next
		ThisParam = Nothing
		Exit Function
		
ErrHand: 
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPegObj", "SetParameterValue", , , , , gWarningLevel)
			.AddlText = ""
			.LogError()
		End With
		Resume ResumeHere
		Resume
	End Function
	
	Public ReadOnly Property offset() As Integer
		Get
			On Error GoTo ErrHand
			
			Dim PItem As clsPItem
			
			' Needs Parent, which GetParameter sets. If the item number is not found, offset stays
			' 0.
			PItem = Parent.PifEqItems.Item(CStr(m_ItemNo))
			If Not PItem Is Nothing Then
				' Sub-items are fixed-size blocks of SISize bytes, so sub-item 0 starts at the
				' item's own offset.
				offset = PItem.offset + (PItem.SISize * m_SubItemNo)
			End If
ResumeHere: 
			On Error Resume Next
			PItem = Nothing
			Exit Property
			
ErrHand: 
			With gErrObj
				.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPegObj", "Offset[Get]", , , , , gWarningLevel)
				.AddlText = ""
				.LogError()
			End With
			Resume ResumeHere
			Resume
		End Get
	End Property
	
	Public ReadOnly Property Parameter() As clsPParam
		Get
			On Error GoTo ErrHand
			
			Parameter = ThisParam
ResumeHere: 
			On Error Resume Next
			Exit Property
			
ErrHand: 
			With gErrObj
				.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPegObj", "Parameter[Get]", , , , , gWarningLevel)
				.AddlText = ""
				.LogError()
			End With
			Resume ResumeHere
			Resume
		End Get
	End Property
	
	Default Public ReadOnly Property Value(ByVal PifData() As Byte, ByVal pif As clsPif) As Object
		Get
			On Error GoTo ErrHand
			
			Dim CurrParam As _IParamType
			
			' With no decoder for this ParamType, Value returns Nothing.
			CurrParam = GetCurrParam(ThisParam.ParamType)
			
			If Not CurrParam Is Nothing Then
				Value = CurrParam.Value(Me.Parameter, PifData, pif)
			End If
ResumeHere: 
			On Error Resume Next
			CurrParam = Nothing
			Exit Property
			
ErrHand: 
			With gErrObj
				.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPegObj", "Value[Get]", , , , , gWarningLevel)
				.AddlText = ""
				.LogError()
			End With
			Resume ResumeHere
			Resume
		End Get
	End Property
	
	Private Sub Class_Terminate_Renamed()
		On Error Resume Next
		
		ThisParam = Nothing
		Parent = Nothing
		
	End Sub
End Class

Friend Class clsPhoneNumbers
	Implements _IParamType

	Private Property IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
		Get
			On Error GoTo ErrHand
			Dim PegObj As New clsPegObj
			With PegObj     'Find the phone # in P.2.6
				'Phone Number
				IParamType_Value = .GetParameterValue(2, 0, 6, PifData, pif)
				' Values longer than 15 characters are cut to their first 15. An empty result has
				' length 0 and passes unchanged.
				If Len(IParamType_Value) > 15 Then IParamType_Value = Left(IParamType_Value, 15)
			End With
			Exit Property
ResumeHere:
			On Error Resume Next
			PegObj = Nothing
			Exit Property

ErrHand:
			With gErrObj
				.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsAccountNumbers", "Value[Get]", , , , , gWarningLevel)
				.AddlText = ""
				.LogError()
			End With
			Resume ResumeHere
			Resume
		End Get
		Set(ByVal vNewValue As Object)

		End Set
	End Property
End Class
