' Stores a device's country code and, when a new code is written, applies that country's defaults
' to other parameters. The code lives at item 1, subitem 0, parameter pp.ParamNo + 2. A write
' stores the code first. For codes 1 to 60 it then copies that country's column from a database
' table into every parameter the table lists.
Option Strict Off
Option Explicit On

Friend Class clsCountryCode
	Implements _IParamType

    Private Property IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
        Get

            On Error GoTo LocalError

            Dim vTemp As Object
            Dim PegObject As clsPegObj

            PegObject = New clsPegObj

            ' The code sits two parameter numbers past pp.ParamNo, so ParamNo 5 reads parameter 7.
            vTemp = PegObject.GetParameterValue(1, 0, pp.ParamNo + 2, PifData, pif)

            IParamType_Value = vTemp

LocalExit:
            On Error Resume Next
            Exit Property
LocalError:
            ' On failure the getter returns the error number in place of the stored code.
            IParamType_Value = Err.Number
            gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "LoadPifParams", , , , , gWarningLevel)

            With gErrObj

                .AddlText = ""
                .MsgBox_Renamed()
                .LogError()

            End With

            Resume LocalExit
            Resume
        End Get
        Set(ByVal value As Object)

            Dim MyDatabase As DAO.Database
            Dim MySet As DAO.Recordset
            Dim DBQuery As String
            Dim CountryValue As Object
            Dim ParamNo As Short
            Dim SubItemNo As Short
            Dim ItemNo As Short
            Dim DBVar As String
            Dim PegObject As clsPegObj
            On Error GoTo LocalError

            PegObject = New clsPegObj

            Call PegObject.SetParameter(1, 0, pp.ParamNo + 2, PifData, pif, value)

            ' Only codes 1 to 60 trigger the table copy; a code such as 0 or 61 is still stored by
            ' the line above but changes nothing else.
            If (value > 0) And (value < 61) Then

                ' The path is the registry RPSPath folder plus the base name, with MDB_EXT added
                ' when opening.
                DBVar = ReadFromRegistry(RPS_EXE, "Setup", "RPSPath") & "\" & CountryCodeFileName()

                MyDatabase = DAODBEngine_definst.OpenDatabase(DBVar & MDB_EXT)

                DBQuery = "SELECT * FROM EZ300CountryCode"

                MySet = MyDatabase.OpenRecordset(DBQuery)


                Do While Not MySet.EOF

                    Call System.Windows.Forms.Application.DoEvents()

                    ItemNo = MySet.Fields("ItemNumber").Value

                    SubItemNo = MySet.Fields("SubItemNumber").Value

                    ParamNo = MySet.Fields("ParameterNumber").Value

                    ' Each country has a column named by its code as text, so code 12 reads field
                    ' "12" of the current row.
                    CountryValue = MySet.Fields(CStr(value)).Value

                    ' Each row names its own target item, subitem and parameter, so the table
                    ' decides which parameters a country overrides.
                    Call PegObject.SetParameter(ItemNo, SubItemNo, ParamNo, PifData, pif, CountryValue)

                    MySet.MoveNext()

                Loop

            End If

' Errors are ignored here because, for codes outside 1 to 60, the recordset and database were
' never opened.
LocalExit:
            On Error Resume Next
            MySet.Close()
            MyDatabase.Close()
            MySet = Nothing
            MyDatabase = Nothing
            Exit Property
LocalError:
            gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPif", "LoadPifParams", , , , , gWarningLevel)

            With gErrObj
                .AddlText = ""
                .MsgBox_Renamed()
                .LogError()
            End With

            Resume LocalExit
            Resume

        End Set
    End Property

    ''' <summary>
    ''' This is the base name only; the caller appends ".mdb".
    ''' Returns the country code definition base name, with no extension.
    ''' </summary>
    Public Function CountryCodeFileName() As String


        CountryCodeFileName = "EZ200CountryCodedefs"

    End Function

End Class
