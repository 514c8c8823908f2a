''' <summary>
''' Keeps string settings by name and turns them into one line of text and back. SetValue adds or
''' overwrites entries. GetValue converts a stored value to the requested VariantType, or returns a
''' default for that type when the name is absent. ToStringText and FromString write and read the
''' dictionary as name;value pairs joined by colons, with each part passed through EncodeValue or
''' DecodeValue. FromString replaces the whole dictionary, so values set before it are lost. Errors
''' go to subGlobalErrorHandler with a location label.
''' </summary>
Public Class cGeneralSettings
    ''' <summary>
    ''' Keyed by property name with the default case-sensitive comparer, and each entry also stores
    ''' that name in strPropName.
    ''' </summary>
    Public dicList As New Dictionary(Of String, cGeneralSetting)

    ''' <summary>
    ''' An existing name is updated in place and a new name gets a fresh cGeneralSetting, so a name
    ''' never has two entries.
    ''' </summary>
    Public Sub SetValue(ByVal PropName As String, ByVal strValue As String)
10:
20:         On Error GoTo L0
        Dim cProp As cGeneralSetting
30:         If dicList.ContainsKey(PropName) = True Then
40:             On Error Resume Next
50:             cProp = dicList(PropName)
60:             cProp.strPropValue = strValue
70:
        Else
80:             cProp = New cGeneralSetting
90:             cProp.strPropName = PropName
100:            cProp.strPropValue = strValue
110:            dicList.Add(PropName, cProp)
120:
        End If
130:        Err.Clear()
140:        cProp = Nothing
150:        Exit Sub
L0:
160:        Call subGlobalErrorHandler(Err, Erl, "cGeneralSettings.SetValue")
    End Sub
    ''' <summary>
    ''' A present name is passed through fNZ for the target type and then cast. Integer, Long and
    ''' Double fall back to 0 when fNZ does not return a number. A present name with a type outside
    ''' the listed cases leaves the result as Nothing.
    ''' </summary>
    Public Function GetValue(ByVal PropName As String, Optional intDataType As VariantType = VariantType.String) As Object
10:
20:         Dim fNZret As Object
30:         Dim cProp As cGeneralSetting
40:         On Error GoTo L2
50:         If dicList.ContainsKey(PropName) = True Then
60:             On Error Resume Next
70:             cProp = dicList(PropName)
80:             Err.Clear()
90:             If (cProp Is Nothing) = False Then
100:                Select Case intDataType
                    Case VariantType.String
110:                        GetValue = CStr(cProp.strPropValue)
120:
                    Case VariantType.Boolean
130:                        fNZret = fNZ(cProp.strPropValue, VariantType.Boolean)
140:                        GetValue = CBool(fNZret)
150:
                    Case VariantType.Integer
160:                        fNZret = fNZ(cProp.strPropValue, VariantType.Integer)
170:                        If IsNumeric(fNZret) = True Then
180:                            GetValue = CInt(fNZret)
190:
                        Else
200:                            GetValue = 0
210:
                        End If
220:
                    Case VariantType.Long
230:                        fNZret = fNZ(cProp.strPropValue, VariantType.Long)
240:                        If IsNumeric(fNZret) = True Then
250:                            GetValue = CLng(fNZret)
260:
                        Else
270:                            GetValue = 0
280:
                        End If
290:
                    Case VariantType.Double
300:                        fNZret = fNZ(cProp.strPropValue, VariantType.Double)
310:                        If IsNumeric(fNZret) = True Then
320:                            GetValue = CDbl(fNZret)
330:
                        Else
340:                            GetValue = 0
350:
                        End If
360:
                    ' Currency is returned as a Double, and only a DBNull result from fNZ becomes
                    ' 0.
                    Case VariantType.Currency
370:                        fNZret = fNZ(cProp.strPropValue, VariantType.Currency)
380:                        If IsDBNull(fNZret) = False Then
390:                            GetValue = CDbl(fNZret)
400:
                        Else
410:                            GetValue = 0
420:
                        End If
430:
                    ' The date is rebuilt from the string form of the stored value by
                    ' GetCuluturedDate.
                    Case VariantType.Date
440:                        fNZret = fNZ(cProp.strPropValue, VariantType.Date)
450:                        GetValue = GetCuluturedDate(CStr(fNZret))
460:
                End Select
            End If
470:
        Else
480:            Select Case intDataType
                ' For an absent name, Date gives the default Date value, numeric types give 0,
                ' Boolean gives False, and any other type gives an empty string.
                Case VariantType.Date
490:                    GetValue = CDate(Nothing)
500:
                Case VariantType.String
510:                    GetValue = ""
520:
                Case VariantType.Boolean
530:                    GetValue = False
540:
                Case VariantType.Integer, VariantType.Currency, VariantType.Double, VariantType.Long
550:                    GetValue = 0
560:
                Case Else
570:                    GetValue = ""
580:
            End Select
        End If
590:        cProp = Nothing
600:        Exit Function
' Errors with this number are cleared and execution resumes at the statement after the failing
' one; any other error goes to the global handler.
L2:
610:        If Err.Number = -2147467259 Then
            Err.Clear()
620:            Resume Next
630:
        Else
640:            Call subGlobalErrorHandler(Err, Erl, "cGeneralSettings.GetValue")
650:
        End If
    End Function

    ''' <summary>
    ''' An empty input leaves dicList unchanged. For example, "a;1:b;2" gives a=1 and b=2. If a name
    ''' appears twice, the first entry is kept. A segment without ";" raises an index error that
    ''' goes to the handler and leaves only the entries parsed before it.
    ''' </summary>
    Public Sub FromString(ByVal StringToParse As String)
10:
20:
30:         Dim newPropValue As cGeneralSetting
40:         On Error GoTo L0
50:         If StringToParse = "" Then Exit Sub
60:
70:         Dim arrLines As Object = Split(StringToParse, ":")
80:         dicList = New Dictionary(Of String, cGeneralSetting)
90:         For Each strline As Object In arrLines
100:            Dim arr As Object = Split(CStr(strline), ";")
110:            newPropValue = New cGeneralSetting
120:            With newPropValue
130:                .strPropName = DecodeValue(arr(0))
140:                .strPropValue = DecodeValue(arr(1))
            End With
150:            If dicList.ContainsKey(newPropValue.strPropName) = False Then
160:                dicList.Add(newPropValue.strPropName, newPropValue)
170:
            End If
180:
        Next
190:        newPropValue = Nothing
200:        Exit Sub
L0:
210:        Call subGlobalErrorHandler(Err, Erl, "cGeneralSettings.FromString")
    End Sub
    ''' <summary>
    ''' This is the inverse of FromString: pairs are written in dictionary enumeration order, and an
    ''' empty dictionary gives "".
    ''' </summary>
    Public Function ToStringText() As String
10:
20:
30:         Dim prop As cGeneralSetting, strProp As String
40:         Dim strText As String = ""
50:         On Error GoTo L0
60:         If dicList.Count > 0 Then
70:             For Each prop In dicList.Values
80:                 With prop
90:                     strProp = EncodeValue(.strPropName) & ";"
100:                    strProp = strProp & EncodeValue(.strPropValue)
                End With
110:                If strText <> "" Then
120:                    strText = strText & ":" & strProp
130:
                Else
140:                    strText = strProp
150:
                End If
160:
            Next
170:
        End If
180:        ToStringText = strText
190:        prop = Nothing
200:        Exit Function
L0:
210:        Call subGlobalErrorHandler(Err, Erl, "OutlookSettings.ToString")
    End Function
End Class

''' <summary>
''' Holds one name/value pair for cGeneralSettings.
''' </summary>
Public Class cGeneralSetting
    Public strPropName As String
    ''' <summary>
    ''' Has no declared type, so it is an Object and can hold values that are not strings.
    ''' </summary>
    Public strPropValue
End Class

''' <summary>
''' Groups a name, URL, GUID and enSharePointListType with no behaviour of its own.
''' </summary>
Public Class cField
    Public sName As String
    Public sURL As String
    Public GUID As String
    Public ListType As enSharePointListType
End Class
