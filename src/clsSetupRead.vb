' Gathers program settings from two sources, the workstation's SuClient.ini (section 0002) and the
' cs2002.setup MySQL table, into the public CurrentSetup and KwaSetups fields, and also returns
' them as an XML string of Name/Value elements. SetupRead finds the setup folder, copies
' SuClient.ini beside the executable when it is missing, and decodes INI keys 01 to 200. It then
' opens the connection through ConnectionOpen and decodes the '00' rows, so a field set by both
' sources ends with the database value. ConnectionOpen relies on dbLoad, which reads credentials
' from the same INI and gets the connection from a class that DllReflection loads from BasePath.
' SaupSetupRead needs an already open connection and decodes the rows of units above '00' and
' below '10' into KwaSetups, with one XML element per unit. Many settings pack several flags into
' one string, read either by character position or by comma item through getValue.
Imports System.Data
Imports MySql.Data.MySqlClient
Imports System.Runtime.InteropServices
Imports System.Xml
Imports cspVarSetup.clsVarSetup
Imports System.Text
Imports System.IO
Imports System.Reflection
Imports System.Math
Imports System.Windows.Forms
Imports cspSetupRead.ModExtension

''' <summary>
''' ProgId registers the class for COM under the given name, so late-bound clients can create it
''' from that string.
''' </summary>
<ProgId("clsSetupRead_NET.clsSetupRead")>
Public Class clsSetupRead
    ''' <summary>
    ''' Filled by SetupRead, first from the INI and then from the '00' rows, and kept between calls.
    ''' A field that a later call does not assign keeps its earlier value. A SetupRead that stops
    ''' after the INI pass leaves the INI fields updated and the database fields as they were.
    ''' </summary>
    Public CurrentSetup As SuRec
    ''' <summary>
    ''' Indexed by unit number. SaupSetupRead resets it to five slots, 0 to 4, and then resizes it
    ''' to each row's su_kwamok, so slot 0 is never filled from the database.
    ''' </summary>
    Public KwaSetups() As KwaSuRec
    ''' <summary>
    ''' Folder in which DllReflection looks for cspConnection.dll. dbLoad sets it to the application
    ''' folder only while it is still empty, so a value assigned before the first connection wins.
    ''' </summary>
    Public BasePath As String
    ''' <summary>
    ''' Setup folder, set by SetupRead from its argument or by BasePathSeek from eSetup.ini, and by
    ''' SaupSetupRead through loadPathSeek. SetupRead builds the source path of SuClient.ini by
    ''' appending the file name to it, so it is expected to end in a backslash.
    ''' </summary>
    Private SuPath As String

    Private Declare Function WritePrivateProfileString _
        Lib "kernel32" Alias "WritePrivateProfileStringA" _
        (lpApplicationName As String,
         lpKeyName As String,
         lpString As String,
         lpFileName As String) As Integer
    ''' <summary>
    ''' Declared Auto, so the Unicode entry point is used and the text lands in the StringBuilder.
    ''' The function copies at most nSize - 1 characters plus a terminating NUL, so each caller's
    ''' buffer capacity caps the length of the value it can read. When the key is absent, the
    ''' default string is copied instead.
    ''' </summary>
    Private Declare Auto Function GetPrivateProfileString _
        Lib "kernel32" (lpAppName As String,
        lpKeyName As String,
        lpDefault As String,
        lpReturnedString As StringBuilder,
        nSize As Integer,
        lpFileName As String) As Integer
    ''' <summary>
    ''' The ANSI entry point writes the module path into the String passed in, which is why
    ''' loadPathSeek hands it a preallocated buffer of spaces. An hModule of 0 asks for the path of
    ''' the running executable.
    ''' </summary>
    Private Declare Function GetModuleFileName _
        Lib "kernel32" Alias "GetModuleFileNameA" _
        (hModule As Integer,
        lpFileName As String,
        nSize As Integer) As Integer

    ''' <summary>
    ''' Returns the folder of the running executable with its trailing backslash. It returns oldPath
    ''' instead when the path cannot be read or when the file name starts with VB in any case.
    ''' Example: for C:\App\prog.exe, Dir gives prog.exe and Left keeps the first 15 - 8 = 7
    ''' characters, C:\App\. On Error Resume Next keeps runtime errors from reaching the caller.
    ''' </summary>
    Private Function loadPathSeek(ByRef oldPath As String) As String
        On Error Resume Next

        Dim fullpath As String
        ' A 260-character buffer of spaces for the API to write into.
        fullpath = Space(260)
        If Not GetModuleFileName(
            0,
            fullpath,
            Len(fullpath)) = 0 Then
            ' The API writes the path followed by a NUL, with the leftover spaces after it;
            ' cutting at the first Chr(0) leaves just the path. The count tested above is the
            ' number of characters copied, and 0 means failure.
            fullpath = Left$(fullpath, InStr(fullpath, Chr(0)) - 1)
            Dim getDir As String
            ' Given a full file path, Dir returns only the file name when the file exists. That
            ' name is used both for the VB test and to strip the name off the path.
            getDir = Dir(fullpath)
            If UCase(Left$(getDir, 2)) = "VB" Then
                loadPathSeek = oldPath
            Else

                loadPathSeek = Left$(fullpath, Len(fullpath) - Len(getDir))
            End If
        Else
            loadPathSeek = oldPath
        End If
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Reuses Con when it exists and is not Closed; only Nothing or Closed leads to a fresh
    ''' connection built by dbLoad from the INI next to the executable. On failure, the half-built
    ''' connection is closed and disposed and the ByRef Con is set to Nothing, so the caller is not
    ''' left holding a failed object.
    ''' </summary>
    Public Function ConnectionOpen(ByRef Con As MySqlConnection, Optional MsgShow As Boolean = False) As Boolean

        If Con Is Nothing OrElse Con.State = ConnectionState.Closed Then
            ' MsgShow is passed as dbLoad's MsgNonDisplay argument, so the two messages exclude
            ' each other. With MsgShow True, dbLoad stays silent and the generic failure box below
            ' appears. With False, dbLoad may show its own INI message and this one is skipped.
            If Not dbLoad(Application.StartupPath & "\", Con, MsgShow) Then
                If Not Con Is Nothing Then
                    Con.Close()
                    Con.Dispose()
                End If

                Con = Nothing

                If MsgShow = True Then
                    MsgBox("Database연결에 실패하였습니다.", vbInformation, "예 시 회 사 (주)")
                End If
                Return False
            End If

        End If
        ' A connection in any state other than Closed, as well as a successful reload, returns
        ' True.
        Return True
    End Function


    ''' <summary>
    ''' Returns the comma-separated item at the zero-based Index, or an empty string when the list
    ''' is shorter. Example: for Y,N,3, Index 1 gives N and Index 5 gives an empty string. Split on
    ''' an empty Value yields one empty item, so every Index of 0 or more gives an empty string
    ''' then. Items are not trimmed, so spaces around commas stay in the result.
    ''' </summary>
    Public Function getValue(ByVal Value As String, ByVal Index As Integer) As String
        Dim temp() As String = Split(Value, ",")

        If UBound(temp) < Index Then
            Return ""
        End If

        Return temp(Index)
    End Function

    ''' <summary>
    ''' Fills CurrentSetup first from the workstation INI and then from the clinic-wide database
    ''' rows. Returns the record and sets xmlString to a &lt;Setup&gt; document with one &lt;X
    ''' Name="X" Value="..."/&gt; child per stored field. If the connection fails or no '00' rows
    ''' exist, it shows a message and returns Nothing, and xmlString is left as it was.
    ''' </summary>
    Public Function SetupRead(ByRef ConTrue As Boolean, ByRef Con As MySqlConnection, Optional ByRef SetupPath As String = "", Optional ByRef MsgNonDisplay As Boolean = False, Optional ByRef xmlString As String = "") As SuRec
        ' One XmlDocument collects every field from both sources. Elements are appended in the
        ' order the fields are read: INI keys first, then database rows.
        Dim doc As XmlDocument = New XmlDocument()

        Dim declNode As XmlNode
        Dim pnode As XmlNode
        Dim cNode As XmlNode
        Dim Attr As XmlAttribute
        Dim SuClient As String
        Dim SuCode As String

        Dim Name As String
        Dim Value As String
        Dim RecNo As Integer

        ' XmlMake receives cNode and Attr ByRef and overwrites both on every call, so they serve
        ' only as scratch storage.
        cNode = Nothing
        Attr = Nothing

        Dim sQuery As String
        Dim DtTable As DataTable

        ' A non-blank path gets a trailing backslash, so that appending SuClient.ini forms a file
        ' path; blank or unreachable paths fall back below.
        SuPath = Trim(SetupPath)
        If Trim(SuPath) <> "" And Right(SuPath, 1) <> "\" Then SuPath = SuPath & "\"
        ' vbDirectory asks Dir for directories, so a non-empty result means SuPath names an
        ' existing folder. Otherwise the path comes from eSetup.ini through BasePathSeek.
        If Trim(SuPath) = "" Or Dir(SuPath, vbDirectory) = "" Then
            ' BasePathSeek stores the eSetup.ini value straight into SuPath without adding a
            ' trailing backslash, so that value must already end in one. X:\dir\ gives
            ' X:\dir\SuClient.ini, while X:\dir would give X:\dirSuClient.ini. Its Boolean result
            ' is not checked. A blank value leaves SuPath empty, and the source path becomes just
            ' SuClient.ini, relative to the current directory.
            BasePathSeek("")
        End If
        ' This local copy beside the executable is the file that both the loop below and dbLoad
        ' read. The copy under SuPath serves only as the source when no local file exists yet.
        SuClient = Application.StartupPath & "\SuClient.ini"
        SuCode = SuPath & "SuClient.ini"
        '환경설정파일이 존재하지 않으면
        '클라이언트로 복사해준다.
        If Not System.IO.File.Exists(SuClient) Then

            ' Copies only when no local file exists; an existing local file is left as it is. A
            ' missing source makes File.Copy throw, and nothing in this method catches it.
            System.IO.File.Copy(SuCode, SuClient)
        End If

        Dim Buffer As StringBuilder

        Dim lpApplicationName As String
        Dim lpDefault As String

        ' All INI settings live in section 0002, and dbLoad reads its connection parameters from
        ' the same section.
        lpApplicationName = "0002"

        ' The encoding in the declaration is only a label. OuterXml returns a .NET string, so the
        ' real bytes are decided by whoever saves it.
        declNode = doc.CreateXmlDeclaration("1.0", "ks_c_5601-1987", "")
        doc.AppendChild(declNode)
        pnode = doc.CreateElement("Setup")
        doc.AppendChild(pnode)
        ' Reads every key from 01 to 200, whether or not the Select below uses it. Format pads to
        ' two digits, so keys 1 to 99 are 01 to 99 and the rest are 100 to 200, which is why the
        ' case labels mix both widths.
        For RecNo = 1 To 200
            ' A fresh 80-character buffer each time caps every INI value at 79 characters.
            Buffer = New StringBuilder(80)
            Name = Format(RecNo, "00")
            ' A missing key yields this default, which after the trimming below is an empty
            ' string. So each field handled in this loop is assigned on every call even when its
            ' key is missing, unlike the database fields, which change only when their row exists.
            lpDefault = " "
            GetPrivateProfileString(lpApplicationName, Name, lpDefault, Buffer, Buffer.Capacity, SuClient)
            ' GetStr with no size walks the whole string, removing NULs and turning every
            ' apostrophe into a backtick. An INI value therefore never reaches the record with a
            ' "'" in it.
            Value = RTrim(GetStr(Buffer.ToString)) '읽어온 값을 value 변수에 넣어준다.

            ' Keys are matched as strings. Keys with no Case, and the empty Cases 11, 12, 16, 17
            ' and 18, are read and then dropped.
            Select Case Name
                Case "01" '서버고정경로(265)
                    CurrentSetup.ServerPath = Value
                    XmlMake(doc, pnode, cNode, Attr, "ServerPath", CurrentSetup.ServerPath)
                Case "02" '사용자폴더()
                    CurrentSetup.UserDir = Value
                    XmlMake(doc, pnode, cNode, Attr, "UserDir", CurrentSetup.UserDir)
                Case "03" '반스디스크폴더()
                    CurrentSetup.BackUpDir = Value
                    XmlMake(doc, pnode, cNode, Attr, "BackUpDir", CurrentSetup.BackUpDir)
                Case "04" 'Db서버파일경로(013)
                    CurrentSetup.DBDir = Value
                    XmlMake(doc, pnode, cNode, Attr, "DBDir", CurrentSetup.DBDir)
                Case "05" 'DB서버기타(138)
                    CurrentSetup.DBEtc = Value
                    XmlMake(doc, pnode, cNode, Attr, "DBEtc", CurrentSetup.DBEtc)
                Case "09"   'Setup33(005)
                    CurrentSetup.Setup33 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup33", CurrentSetup.Setup33)
                Case "10"
                    CurrentSetup.ChartPrt = Value
                    XmlMake(doc, pnode, cNode, Attr, "ChartPrt", CurrentSetup.ChartPrt)
                Case "11"
                Case "12"
                Case "13"   '차트뒷면출력(통상)(003)
                    CurrentSetup.ChurbangPrt = Value
                    XmlMake(doc, pnode, cNode, Attr, "ChurbangPrt", CurrentSetup.ChurbangPrt)
                Case "14"   '환자사진사용여부(007)
                    ' Only an exact Y after trimming and upper-casing turns it on. XmlMake stores
                    ' the Boolean as the text True or False.
                    If UCase(Trim(Value)) = "Y" Then
                        CurrentSetup.PhotoYn = True
                    Else
                        CurrentSetup.PhotoYn = False
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "PhotoYn", CurrentSetup.PhotoYn)
                Case "15"   '환자사진경로(013)
                    CurrentSetup.PhotoDir = Value
                    XmlMake(doc, pnode, cNode, Attr, "PhotoDir", CurrentSetup.PhotoDir)
                Case "16"
                Case "17"
                Case "18"
                Case "19"   '중복접수체크사용여부
                    ' The raw text is kept as Setup2, and the flag comes from the second comma
                    ' item. Example: N,Y gives True, while Y alone gives False because item 1 is
                    ' missing.
                    CurrentSetup.Setup2 = Value
                    CurrentSetup.cs20_2_중복체크 = (getValue(Value, 1) = "Y")
                    XmlMake(doc, pnode, cNode, Attr, "Setup2", CurrentSetup.Setup2)
                Case "20"   '진찰이미지(008)
                    CurrentSetup.JinChalImage = Value
                    XmlMake(doc, pnode, cNode, Attr, "JinChalImage", CurrentSetup.JinChalImage)
                Case "21"   '차트이미지경로(013)
                    CurrentSetup.ChartImgDir = Value
                    XmlMake(doc, pnode, cNode, Attr, "ChartImgDir", CurrentSetup.ChartImgDir)
                Case "22"   '롤프린터
                    ' Value packs a flag and settings: the upper-cased first character is the use
                    ' flag, everything from character 3 on is kept as RollprtSet, and comma item
                    ' 12 is a separate flag. Any first character other than N, including an empty
                    ' value, sets RollprtYn to True.
                    CurrentSetup.RollprtUse = Left(Trim(Value), 1).ToUpper()
                    CurrentSetup.RollprtYn = Not CurrentSetup.RollprtUse = "N"
                    CurrentSetup.RollprtSet = Mid(Value, 3)
                    CurrentSetup.RollOnlyHCodeExists = (getValue(Value, 12) = "Y")
                    XmlMake(doc, pnode, cNode, Attr, "RollprtYn", CurrentSetup.RollprtYn)
                    XmlMake(doc, pnode, cNode, Attr, "RollprtSet", CurrentSetup.RollprtSet)
                Case "23"   '롤프린터경로(013)
                    CurrentSetup.RollPrt = Value
                    XmlMake(doc, pnode, cNode, Attr, "RollPrt", CurrentSetup.RollPrt)
                Case "24"   '진료예약실사용여부(028)
                    ' Three flags sit at the fixed positions 1, 3 and 5. For example, Y,N,Y gives
                    ' Jinys True, Jinsk False and Jinmc True. The test goes by character position,
                    ' not by comma item, so extra spaces or longer items shift the flags.
                    If UCase(Left(Value, 1)) = "Y" Then
                        CurrentSetup.Jinys = True
                    Else
                        CurrentSetup.Jinys = False
                    End If
                    If UCase(Mid(Value, 3, 1)) = "Y" Then
                        CurrentSetup.Jinsk = True
                    Else
                        CurrentSetup.Jinsk = False
                    End If
                    If UCase(Mid(Value, 5, 1)) = "Y" Then
                        CurrentSetup.Jinmc = True
                    Else
                        CurrentSetup.Jinmc = False
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "Jinys", CurrentSetup.Jinys)
                    XmlMake(doc, pnode, cNode, Attr, "Jinsk", CurrentSetup.Jinsk)
                    XmlMake(doc, pnode, cNode, Attr, "Jinmc", CurrentSetup.Jinmc)
                Case "25"    '캡춰/차트연동
                    ' The first character is the capture flag; character 3 is kept as it is,
                    ' without case or range checks.
                    If UCase(Left(Value, 1)) = "Y" Then
                        CurrentSetup.CaptureYn = True
                    Else
                        CurrentSetup.CaptureYn = False
                    End If
                    CurrentSetup.Setup89 = Mid(Value, 3, 1)
                    XmlMake(doc, pnode, cNode, Attr, "CaptureYn", CurrentSetup.CaptureYn)
                    XmlMake(doc, pnode, cNode, Attr, "Setup89", CurrentSetup.Setup89)
                Case "26"    '캡처COM포트번호
                    CurrentSetup.CapComPort = Value
                    XmlMake(doc, pnode, cNode, Attr, "CapComPort", CurrentSetup.CapComPort)
                Case "27"    '캡처저장경로
                    CurrentSetup.CapDir = Value
                    XmlMake(doc, pnode, cNode, Attr, "CapDir", CurrentSetup.CapDir)
                Case "28"
                    CurrentSetup.CapEtc = Value
                    XmlMake(doc, pnode, cNode, Attr, "CapEtc", CurrentSetup.CapEtc)
                Case "29"    'Setup56
                    CurrentSetup.Setup56 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup56", CurrentSetup.Setup56)
                Case "31"    '파라메디컬바코드사용
                    ' Only comma items 4 and 5 are read here, and each must be exactly an
                    ' upper-case Y; items 0 to 3 are not used.
                    If getValue(Value, 4) = "Y" Then
                        CurrentSetup.PBarcodeJupsu = True
                    Else
                        CurrentSetup.PBarcodeJupsu = False
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "PBarcodeJupsu", CurrentSetup.PBarcodeJupsu)
                    If getValue(Value, 5) = "Y" Then
                        CurrentSetup.PBarcodeMsg = True
                    Else
                        CurrentSetup.PBarcodeMsg = False
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "PBarcodeMsg", CurrentSetup.PBarcodeMsg)
                Case "33"
                    CurrentSetup.Setup145 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup145", CurrentSetup.Setup145)
                Case "34"
                    CurrentSetup.Setup148 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup148", CurrentSetup.Setup148)
                Case "35"
                    CurrentSetup.Setup157 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup157", CurrentSetup.Setup157)
                Case "38"
                    CurrentSetup.Setup88 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup88", CurrentSetup.Setup88)
                Case "39"
                    CurrentSetup.Setup165 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup165", CurrentSetup.Setup165)
                Case "40"
                    CurrentSetup.Setup109 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup109", CurrentSetup.Setup109)
                Case "41"   '약국출력경로
                    CurrentSetup.YakukPrt = Value
                    XmlMake(doc, pnode, cNode, Attr, "YakukPrt", CurrentSetup.YakukPrt)
                Case "42"   '주사실출력경로
                    CurrentSetup.JusasilPrt = Value
                    XmlMake(doc, pnode, cNode, Attr, "JusasilPrt", CurrentSetup.JusasilPrt)
                Case "43"   '검사실출력경로
                    CurrentSetup.GumsasilPrt = Value
                    XmlMake(doc, pnode, cNode, Attr, "GumsasilPrt", CurrentSetup.GumsasilPrt)
                Case "44"
                    CurrentSetup.IhakPrt = Value
                    XmlMake(doc, pnode, cNode, Attr, "IhakPrt", CurrentSetup.IhakPrt)
                Case "45"   '처치실출력경로
                    CurrentSetup.XrayPrt = Value
                    XmlMake(doc, pnode, cNode, Attr, "XrayPrt", CurrentSetup.XrayPrt)
                Case "46"
                    CurrentSetup.PandokPrt = Value
                    XmlMake(doc, pnode, cNode, Attr, "PandokPrt", CurrentSetup.PandokPrt)
                Case "47"
                    CurrentSetup.Setup90 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup90", CurrentSetup.Setup90)
                Case "48"
                    CurrentSetup.Setup57 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup57", CurrentSetup.Setup57)
                Case "49"   '예약출력경로
                    CurrentSetup.Setup26 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup26", CurrentSetup.Setup26)
                Case "50"   '접수평가출력경로
                    CurrentSetup.Setup27 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup27", CurrentSetup.Setup27)
                Case "51"   '명찰출력경로
                    CurrentSetup.MyungPrt = Value
                    XmlMake(doc, pnode, cNode, Attr, "MyungPrt", CurrentSetup.MyungPrt)
                Case "61"   '통계출력경로
                    CurrentSetup.TonggyePrt = Value
                    XmlMake(doc, pnode, cNode, Attr, "TonggyePrt", CurrentSetup.TonggyePrt)
                Case "63"
                    CurrentSetup.Setup73 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup73", CurrentSetup.Setup73)
                Case "68"    '1번째만사용
                    ' Three fields come from fixed positions: character 1, two characters from
                    ' position 3 and one from position 6, the last two taken from the trimmed
                    ' value. Example: Y,03,1 gives Y, 03 and 1. A blank middle part defaults to
                    ' 01. A first character other than Y in either case clears Setup181 instead,
                    ' and that rule is applied last.
                    CurrentSetup.Setup180 = Left(Value, 1)
                    CurrentSetup.Setup181 = Trim(Mid(Trim(Value), 3, 2))
                    CurrentSetup.Setup182 = Trim(Mid(Trim(Value), 6, 1))
                    If Trim(CurrentSetup.Setup181) = "" Then CurrentSetup.Setup181 = "01"
                    If UCase(CurrentSetup.Setup180) <> "Y" Then CurrentSetup.Setup181 = ""
                    XmlMake(doc, pnode, cNode, Attr, "Setup180", CurrentSetup.Setup180)
                    XmlMake(doc, pnode, cNode, Attr, "Setup181", CurrentSetup.Setup181)
                    XmlMake(doc, pnode, cNode, Attr, "Setup182", CurrentSetup.Setup182)
                Case "71"    '접수(미접) 사용
                    CurrentSetup.Setup44 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup44", CurrentSetup.Setup44)
                Case "72"    '점심사용
                    CurrentSetup.Setup45 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup45", CurrentSetup.Setup45)
                Case "73"    '예약내원
                    CurrentSetup.Setup46 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup46", CurrentSetup.Setup46)
                Case "74"    '재진접수대기색
                    CurrentSetup.Setup47 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup47", CurrentSetup.Setup47)
                Case "75"    '재진예약내원색
                    CurrentSetup.Setup48 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup48", CurrentSetup.Setup48)
                Case "76"    '취소색
                    CurrentSetup.Setup49 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup49", CurrentSetup.Setup49)
                Case "77"    '일정안내사용(049)
                    CurrentSetup.Setup61 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup61", CurrentSetup.Setup61)
                Case "78"
                    CurrentSetup.Setup70 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup70", CurrentSetup.Setup70)
                Case "79"
                    CurrentSetup.Setup78 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup78", CurrentSetup.Setup78)
                Case "80"    '의료기관coughnet 구분 1번째만사용>>
                    CurrentSetup.Setup82 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup82", CurrentSetup.Setup82)
                Case "83"
                    CurrentSetup.Setup99 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup99", CurrentSetup.Setup99)
                Case "87"
                    CurrentSetup.Setup114 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup114", CurrentSetup.Setup114)
                Case "88"
                    CurrentSetup.Setup118 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup118", CurrentSetup.Setup118)
                Case "89"
                    ' Positions 1 and 3 are stored as they stand, without checks.
                    CurrentSetup.Setup149 = Left(Value, 1)
                    CurrentSetup.Setup151 = Mid(Value, 3, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup149", CurrentSetup.Setup149)
                    XmlMake(doc, pnode, cNode, Attr, "Setup151", CurrentSetup.Setup151)
                Case "93"
                    CurrentSetup.Setup184 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup184", CurrentSetup.Setup184)
                Case "94"
                    CurrentSetup.Setup225 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup225", CurrentSetup.Setup225)
                Case "95"
                    CurrentSetup.Setup135 = Value
                    ' A blank value becomes G, so Setup135 is never empty after this loop.
                    If Trim(CurrentSetup.Setup135) = "" Then CurrentSetup.Setup135 = "G"
                    XmlMake(doc, pnode, cNode, Attr, "Setup135", CurrentSetup.Setup135)
                Case "102"
                    CurrentSetup.Setup159 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup159", CurrentSetup.Setup159)
                Case "103"
                    CurrentSetup.Setup160 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup160", CurrentSetup.Setup160)
                Case "106"
                    CurrentSetup.Setup248 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup248", CurrentSetup.Setup248)
                Case "122"
                    CurrentSetup.Setup233 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup233", CurrentSetup.Setup233)
                Case "123"   '재진창 경과명 길이
                    CurrentSetup.Setup236 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup236", CurrentSetup.Setup236)
                Case "125"    '명부밴드
                    ' The band settings come from five comma items through GetOrDefault. None of
                    ' them goes into the XML, and neither do the fields of keys 126, 130, 144,
                    ' 145, 147, 155 and 157, so callers that use only xmlString never see them.
                    Dim v = Split(Value, ",")
                    CurrentSetup.nameBand_use = (GetOrDefault(v, 0) = "Y")
                    CurrentSetup.nameBand_site = GetOrDefault(v, 1)
                    ' Any site other than Z or z is stored as O; a lower-case z passes the check
                    ' and is kept as z.
                    If UCase(CurrentSetup.nameBand_site) <> "Z" Then CurrentSetup.nameBand_site = "O"
                    CurrentSetup.nameBand_method = GetOrDefault(v, 2)
                    ' This is a string comparison, so an empty or 0 method becomes 1, while 2 or 9
                    ' is kept.
                    If Trim(CurrentSetup.nameBand_method) < "1" Then CurrentSetup.nameBand_method = "1"
                    CurrentSetup.nameBand_printer = GetOrDefault(v, 3)
                    CurrentSetup.nameBand_useWere = (GetOrDefault(v, 4) = "Y")
                Case "126"
                    CurrentSetup.환자특정정보사용여부 = (UCase(Value) = "Y")
                Case "130"
                    ' Val reads the leading number and gives 0 for text that does not start with
                    ' one.
                    CurrentSetup.nameBand_left = Val(Value)
                Case "143"
                    CurrentSetup.GumsaWanPatientSeen = Value
                    XmlMake(doc, pnode, cNode, Attr, "GumsaWanPatientSeen", CurrentSetup.GumsaWanPatientSeen)
                Case "144"    '동물실험테이블용 출력경로
                    CurrentSetup.tangjePrt = Value
                Case "145"  '명부순서
                    CurrentSetup.listAscending = (UCase(Value) = "Y")
                Case "147"    '내과접수,진료시간 출력
                    CurrentSetup.JupsuJKDisplay = (UCase(Value) = "Y")
                Case "154"
                    ' Three settings are read: character 1 of the trimmed value, two characters
                    ' from position 3, and comma item 2 as a third flag. Example: Y,01,Y gives Y,
                    ' 01 and True. Only the first two go into the XML.
                    CurrentSetup.DdocdocUsePC = Left(Trim(Value), 1)
                    CurrentSetup.DdocdocUseSaup = Mid(Trim(Value), 3, 2)
                    CurrentSetup.UseVideoComputer = (getValue(Value, 2) = "Y")
                    XmlMake(doc, pnode, cNode, Attr, "DdocdocUsePC", CurrentSetup.DdocdocUsePC)
                    XmlMake(doc, pnode, cNode, Attr, "DdocdocUseSaup", CurrentSetup.DdocdocUseSaup)
                Case "155"    '메디홈사업자
                    ' Unlike key 154, only the first character is read from the trimmed value.
                    ' Positions 3 and 6 are taken from the value as it stands, so leading spaces
                    ' shift them.
                    CurrentSetup.MedihomeUsePC = Left(Trim(Value), 1)
                    CurrentSetup.MedihomeUseSaup = Mid(Value, 3, 2)
                    CurrentSetup.MedihomePCgubun = Mid(Value, 6, 1)
                Case "156"      '국고산업
                    CurrentSetup.Setup252 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup252", CurrentSetup.Setup252)
                Case "157"    '메인광고위치 클릭관리페이지광고볼수있는사업자
                    ' Positions 1 and 3 are stored as single characters, without checks, and
                    ' neither goes into the XML.
                    CurrentSetup.MainAdPosition = Mid(Value, 1, 1)
                    CurrentSetup.ClickMngAdSee = Mid(Value, 3, 1)
            End Select
        Next


        'db에서 setup정보 읽어옴.
        If Not ConnectionOpen(Con, True) Then Return Nothing
        ' Rows with su_kwamok '00' are read here; rows above '00' and below '10' belong to
        ' SaupSetupRead.
        sQuery = "SELECT su_no, su_value FROM cs2002.setup"
        sQuery &= " WHERE su_kwamok = '00'"
        ' DB_SELECT switches the connection's current database to cs2002 before running the query.
        DtTable = DB_SELECT(sQuery, Con)

        If DtTable.Rows.Count = 0 Then
            MsgBox("환경설정(서버)을 확인하세요.", vbInformation, "예 시 회 사 (주)")
            DtTable = Nothing
            Return Nothing
        End If

        For Each DtRow As DataRow In DtTable.Rows
            ' su_no is trimmed and converted to a number, so it must hold digits; a non-numeric
            ' su_no makes CShort throw.
            RecNo = CShort(Trim(DtRow("su_no")))

            ' Only these five rows lose their trailing spaces; every other value keeps them, which
            ' matters for the fixed-position reads and exact comparisons below. A NULL su_value
            ' fails the conversion to String and throws.
            If RecNo = 132 Or RecNo = 154 Or RecNo = 155 Or RecNo = 156 Or RecNo = 157 Then
                Value = RTrim(DtRow("su_value"))
            Else
                Value = DtRow("su_value")
            End If
            ' Each row number picks its fields, and rows with no Case are skipped. A repeated
            ' su_no is applied again, so the last row wins in CurrentSetup while the XML holds an
            ' element for each.
            Select Case RecNo
                Case 1 '병원이름

                    CurrentSetup.HosName = Value
                    XmlMake(doc, pnode, cNode, Attr, "HosName", CurrentSetup.HosName)
                Case 2 '지파코드
                    ' Fixed positions: character 1 is the code, character 3 is a Y flag for
                    ' CityYn, and character 5 is a setting that becomes 3 unless it is 1 or 2.
                    ' Example: A,Y,2 gives A, True and 2, while A,N,7 gives A, False and 3.
                    CurrentSetup.Local = Left(Value, 1)
                    CurrentSetup.CityYn = False
                    If UCase(Mid(Value, 3, 1)) = "Y" Then CurrentSetup.CityYn = True
                    CurrentSetup.Setup171 = Mid(Value, 5, 1)
                    If Trim(CurrentSetup.Setup171) <> "1" And Trim(CurrentSetup.Setup171) <> "2" Then
                        CurrentSetup.Setup171 = "3"
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "Local", CurrentSetup.Local)
                    XmlMake(doc, pnode, cNode, Attr, "CityYn", CurrentSetup.CityYn)
                    XmlMake(doc, pnode, cNode, Attr, "Setup171", CurrentSetup.Setup171)
                Case 3
                    ' Three flags sit at positions 1, 3 and 5. Setup18 is read only when
                    ' HanLocalYn is on, and it is upper-cased there, so Y,Y,y gives True, True and
                    ' Y. With HanLocalYn off, Setup18 stays N whatever character 5 holds.
                    CurrentSetup.HanbangYn = False
                    If UCase(Left(Value, 1)) = "Y" Then CurrentSetup.HanbangYn = True
                    CurrentSetup.HanLocalYn = False
                    If UCase(Mid(Value, 3, 1)) = "Y" Then CurrentSetup.HanLocalYn = True
                    CurrentSetup.Setup18 = "N"
                    If CurrentSetup.HanLocalYn Then
                        CurrentSetup.Setup18 = UCase(Mid(Value, 5, 1))
                        If UCase(CurrentSetup.Setup18) <> "Y" Then CurrentSetup.Setup18 = "N"
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "HanbangYn", CurrentSetup.HanbangYn)
                    XmlMake(doc, pnode, cNode, Attr, "HanLocalYn", CurrentSetup.HanLocalYn)
                    XmlMake(doc, pnode, cNode, Attr, "Setup18", CurrentSetup.Setup18)
                Case 4 '비급여구분
                    ' Seven one-character settings sit at the odd positions 1 to 13, and each is
                    ' forced to a default unless it matches. Everything from position 15 on
                    ' becomes Setup246.
                    CurrentSetup.NonYn = False
                    If UCase(Left(Value, 1)) = "Y" Then CurrentSetup.NonYn = True
                    CurrentSetup.Setup94 = "N"
                    If UCase(Mid(Value, 3, 1)) = "Y" Then CurrentSetup.Setup94 = "Y"
                    CurrentSetup.Setup153 = "N"
                    If UCase(Mid(Value, 5, 1)) = "Y" Then CurrentSetup.Setup153 = "Y"
                    CurrentSetup.Setup204 = "N"
                    If UCase(Mid(Value, 7, 1)) = "Y" Then CurrentSetup.Setup204 = "Y"
                    CurrentSetup.Setup240 = UCase(Mid(Value, 9, 1))
                    If UCase(CurrentSetup.Setup240) <> "Y" Then CurrentSetup.Setup240 = "N"
                    CurrentSetup.Setup136 = UCase(Mid(Value, 11, 1))
                    If Trim(CurrentSetup.Setup136) <> "1" Then CurrentSetup.Setup136 = "0"
                    CurrentSetup.Setup218 = UCase(Mid(Value, 13, 1))
                    If Trim(CurrentSetup.Setup136) <> "1" Then CurrentSetup.Setup218 = "N"
                    CurrentSetup.Setup246 = Trim(Mid(Value, 15))

                    ' Combines comma item 8 with two settings decoded above, so this line must
                    ' stay after them. Example: Y,N,Y,N,Y,1,Y,X,Y has item 8 Y, position 9 Y and
                    ' position 11 1, which gives True and makes Setup246 X,Y.
                    CurrentSetup.LtcEMRLoginSign = (getValue(Value, 8) = "Y" AndAlso CurrentSetup.Setup240 = "Y" AndAlso CurrentSetup.Setup136 = "1")
                    XmlMake(doc, pnode, cNode, Attr, "NonYn", CurrentSetup.NonYn)
                    XmlMake(doc, pnode, cNode, Attr, "Setup94", CurrentSetup.Setup94)
                    XmlMake(doc, pnode, cNode, Attr, "Setup153", CurrentSetup.Setup153)
                    XmlMake(doc, pnode, cNode, Attr, "Setup204", CurrentSetup.Setup204)
                    XmlMake(doc, pnode, cNode, Attr, "Setup240", CurrentSetup.Setup240)
                    XmlMake(doc, pnode, cNode, Attr, "Setup136", CurrentSetup.Setup136)
                    XmlMake(doc, pnode, cNode, Attr, "Setup218", CurrentSetup.Setup218)
                    XmlMake(doc, pnode, cNode, Attr, "Setup246", CurrentSetup.Setup246)
                    ' PassYn is set whenever a row 4 exists, whatever its value, and is not reset
                    ' when the row is absent.
                    CurrentSetup.PassYn = True
                Case 6 '암호
                    CurrentSetup.PassWord = Value
                    XmlMake(doc, pnode, cNode, Attr, "PassWord", CurrentSetup.PassWord)
                Case 7
                    CurrentSetup.JDaegi = Left(Value, 1)
                    CurrentSetup.Setup168 = Mid(Value, 3, 1)
                    CurrentSetup.Setup210 = Mid(Value, 3, 1)
                    XmlMake(doc, pnode, cNode, Attr, "JDaegi", CurrentSetup.JDaegi)
                    XmlMake(doc, pnode, cNode, Attr, "Setup168", CurrentSetup.Setup168)
                    XmlMake(doc, pnode, cNode, Attr, "Setup210", CurrentSetup.Setup210)
                Case 8
                    CurrentSetup.IbwonYn = False
                    If UCase(Trim(Value)) = "Y" Then CurrentSetup.IbwonYn = True
                    XmlMake(doc, pnode, cNode, Attr, "IbwonYn", CurrentSetup.IbwonYn)
                Case 9 'Setup129
                    CurrentSetup.Setup129 = Value
                    ' The test trims but the stored value does not, so a 1 with surrounding spaces
                    ' is kept with them.
                    If Trim(CurrentSetup.Setup129) <> "1" And Trim(CurrentSetup.Setup129) <> "2" Then
                        CurrentSetup.Setup129 = "0"
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "Setup129", CurrentSetup.Setup129)
                Case 10
                    ' Joins the first three characters with the three characters from position 5,
                    ' skipping the separator at position 4: 030,050 becomes 030050. Row 11 uses
                    ' the same layout.
                    CurrentSetup.JaboPer = Left(Value, 3) & Mid(Value, 5, 3)
                    XmlMake(doc, pnode, cNode, Attr, "JaboPer", CurrentSetup.JaboPer)
                Case 11
                    CurrentSetup.IlbanPer = Left(Value, 3) & Mid(Value, 5, 3)
                    XmlMake(doc, pnode, cNode, Attr, "IlbanPer", CurrentSetup.IlbanPer)
                Case 12
                    CurrentSetup.KumakRound = Value
                    XmlMake(doc, pnode, cNode, Attr, "KumakRound", CurrentSetup.KumakRound)
                Case 13
                    CurrentSetup.Yewe = Value
                    XmlMake(doc, pnode, cNode, Attr, "Yewe", CurrentSetup.Yewe)
                Case 14
                    ' The first 11 characters and the 5 characters starting at position 13 form
                    ' two separate values; position 12 is not read.
                    CurrentSetup.PMagam = Left(Value, 11)
                    CurrentSetup.SMagam = Mid(Value, 13, 5)
                    XmlMake(doc, pnode, cNode, Attr, "PMagam", CurrentSetup.PMagam)
                    XmlMake(doc, pnode, cNode, Attr, "SMagam", CurrentSetup.SMagam)
                Case 15
                    ' getValue never returns Nothing, so the ?. guard never short-circuits here.
                    ' Items 0 and 3 are compared upper-cased, while item 1 is kept as it stands.
                    ' Item 2 is not read, and PacsComplete is not put in the XML.
                    CurrentSetup.Jaboyn = (getValue(Value, 0)?.ToUpper = "Y")
                    CurrentSetup.Setup19 = getValue(Value, 1)
                    CurrentSetup.PacsComplete = (getValue(Value, 3)?.ToUpper = "Y")
                    XmlMake(doc, pnode, cNode, Attr, "Jaboyn", CurrentSetup.Jaboyn)
                    XmlMake(doc, pnode, cNode, Attr, "Setup19", CurrentSetup.Setup19)
                Case 16
                    CurrentSetup.InfoYn = False
                    ' Both flags read the trimmed value, at positions 1 and 3, and accept Y in
                    ' either case.
                    If UCase(Left(Trim(Value), 1)) = "Y" Then CurrentSetup.InfoYn = True
                    CurrentSetup.InfoJW01 = False
                    If UCase(Mid(Trim(Value), 3, 1)) = "Y" Then CurrentSetup.InfoJW01 = True
                    XmlMake(doc, pnode, cNode, Attr, "InfoYn", CurrentSetup.InfoYn)
                    XmlMake(doc, pnode, cNode, Attr, "InfoJW01", CurrentSetup.InfoJW01)
                Case 17
                    CurrentSetup.SnEntryYn = False
                    If UCase(Trim(Value)) = "Y" Then CurrentSetup.SnEntryYn = True
                    XmlMake(doc, pnode, cNode, Attr, "SnEntryYn", CurrentSetup.SnEntryYn)
                Case 18 'Setup71, Setup146
                    ' When the first character is Y, Setup71 comes from position 3, Setup146 from
                    ' position 5, and Setup147 from comma item 3, the last only if Setup146 is Y.
                    ' Any other first character clears all six fields.
                    If UCase(Left(Value, 1)) = "Y" Then
                        Dim Temp() As String
                        Temp = Split(Value, ",")
                        CurrentSetup.ttsYn = True
                        CurrentSetup.Setup71 = ""
                        If UCase(Mid(Value, 3, 1)) = "Y" Then CurrentSetup.Setup71 = "Y"
                        CurrentSetup.Setup146 = Mid(Value, 5, 1)
                        CurrentSetup.Setup147 = ""
                        If UCase(CurrentSetup.Setup146) = "Y" Then CurrentSetup.Setup147 = getValue(Value, 3)
                        ' The two extra items are read only when the list has six or more items,
                        ' that is, when items 4 and 5 both exist. Example: Y,Y,Y,A,1,2 gives
                        ' Setup147 A, ttsjin 1 and ttsread 2. Neither of the two goes into the
                        ' XML.
                        If Temp.Length > 5 Then
                            '>set1.MFC수 / setup2.1=thread수(최대2개)
                            '현재2022-11-09로 1개jin, 하나 read
                            '별도 setup추가가능
                            CurrentSetup.ttsjin = Temp(4)
                            CurrentSetup.ttsread = Temp(5)
                        Else
                            CurrentSetup.ttsjin = ""
                            CurrentSetup.ttsread = ""
                        End If
                    Else
                        CurrentSetup.ttsYn = False
                        CurrentSetup.Setup71 = ""
                        CurrentSetup.Setup146 = ""
                        CurrentSetup.Setup147 = ""
                        CurrentSetup.ttsjin = ""
                        CurrentSetup.ttsread = ""
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "ttsYn", CurrentSetup.ttsYn)
                    XmlMake(doc, pnode, cNode, Attr, "Setup71", CurrentSetup.Setup71)
                    XmlMake(doc, pnode, cNode, Attr, "Setup146", CurrentSetup.Setup146)
                    XmlMake(doc, pnode, cNode, Attr, "Setup147", CurrentSetup.Setup147)
                Case 19
                    ' Setup4 ends as Y, keeping the case it was written in, or as N. JungmyungPrt
                    ' takes position 3 only when Setup4 is Y and is empty otherwise.
                    CurrentSetup.Setup4 = Left(Value, 1)
                    If UCase(Trim(CurrentSetup.Setup4)) <> "Y" Then CurrentSetup.Setup4 = "N"
                    CurrentSetup.JungmyungPrt = ""
                    If UCase(CurrentSetup.Setup4) = "Y" Then CurrentSetup.JungmyungPrt = Mid(Value, 3, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup4", CurrentSetup.Setup4)
                    XmlMake(doc, pnode, cNode, Attr, "JungmyungPrt", CurrentSetup.JungmyungPrt)
                Case 20
                    ' DDDir keeps a first character of Y or H in either case and becomes N
                    ' otherwise. KichoDir is position 3; when that is empty, it copies DDDir
                    ' unless DDDir is H. Example: Y gives Y and Y, H gives H and an empty
                    ' KichoDir, and N,Y gives N and Y.
                    CurrentSetup.DDDir = Left(Value, 1)
                    If UCase(Left(Value, 1)) <> "Y" And UCase(Left(Value, 1)) <> "H" Then CurrentSetup.DDDir = "N"
                    CurrentSetup.KichoDir = Mid(Value, 3, 1)
                    If UCase(CurrentSetup.KichoDir) = "" And UCase(CurrentSetup.DDDir) <> "H" Then CurrentSetup.KichoDir = CurrentSetup.DDDir
                    CurrentSetup.Setup193 = Mid(Value, 5, 1)
                    XmlMake(doc, pnode, cNode, Attr, "DDDir", CurrentSetup.DDDir)
                    XmlMake(doc, pnode, cNode, Attr, "KichoDir", CurrentSetup.KichoDir)
                    XmlMake(doc, pnode, cNode, Attr, "Setup193", CurrentSetup.Setup193)
                Case 21
                    CurrentSetup.GdiskDir = Value
                    XmlMake(doc, pnode, cNode, Attr, "GdiskDir", CurrentSetup.GdiskDir)
                Case 22
                    CurrentSetup.DiskDir = Value
                    XmlMake(doc, pnode, cNode, Attr, "DiskDir", CurrentSetup.DiskDir)
                Case 23
                    CurrentSetup.MisDir = Value
                    XmlMake(doc, pnode, cNode, Attr, "MisDir", CurrentSetup.MisDir)
                Case 24 '환자 증명사진 출력
                    CurrentSetup.Setup156 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup156", CurrentSetup.Setup156)
                Case 25
                    CurrentSetup.Setup38 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup38", CurrentSetup.Setup38)
                Case 26
                    CurrentSetup.Setup39 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup39", CurrentSetup.Setup39)
                Case 27 '진찰 출력 경로
                    CurrentSetup.JinryoDir = Value
                    XmlMake(doc, pnode, cNode, Attr, "JinryoDir", CurrentSetup.JinryoDir)
                Case 28
                    ' The layout is three 3-character parts at positions 1, 5 and 9, plus the rest
                    ' from position 13, as in aaa,bbb,ccc,rest. The commas at positions 4, 8 and
                    ' 12 are skipped.
                    CurrentSetup.EdiDir = Left(Value, 3)
                    CurrentSetup.Setup77 = Mid(Value, 5, 3)
                    CurrentSetup.Setup127 = Mid(Value, 9, 3)
                    CurrentSetup.Setup113 = Mid(Value, 13)
                    XmlMake(doc, pnode, cNode, Attr, "EdiDir", CurrentSetup.EdiDir)
                    XmlMake(doc, pnode, cNode, Attr, "Setup77", CurrentSetup.Setup77)
                    XmlMake(doc, pnode, cNode, Attr, "Setup127", CurrentSetup.Setup127)
                    XmlMake(doc, pnode, cNode, Attr, "Setup113", CurrentSetup.Setup113)
                Case 29
                    CurrentSetup.EdiSendDir = Value
                    XmlMake(doc, pnode, cNode, Attr, "EdiSendDir", CurrentSetup.EdiSendDir)
                Case 30
                    CurrentSetup.EdiAcceptDir = Value
                    XmlMake(doc, pnode, cNode, Attr, "EdiAcceptDir", CurrentSetup.EdiAcceptDir)
                Case 32
                    ' Setup42 is the first four characters and Setup176 the fifth, with no
                    ' separator between them. Setup250 at position 7 keeps its value only when
                    ' Setup176 is Y and becomes N otherwise. Example: ABCDY,Y gives ABCD, Y and Y.
                    CurrentSetup.Setup42 = Left(Value, 4)
                    CurrentSetup.Setup176 = Mid(Value, 5, 1)
                    CurrentSetup.Setup250 = Mid(Value, 7, 1)
                    If UCase(CurrentSetup.Setup176) <> "Y" Then CurrentSetup.Setup250 = "N"
                    XmlMake(doc, pnode, cNode, Attr, "Setup42", CurrentSetup.Setup42)
                    XmlMake(doc, pnode, cNode, Attr, "Setup176", CurrentSetup.Setup176)
                    XmlMake(doc, pnode, cNode, Attr, "Setup250", CurrentSetup.Setup250)
                Case 33
                    CurrentSetup.Setup41 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup41", CurrentSetup.Setup41)
                Case 34
                    CurrentSetup.Setup40 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup40", CurrentSetup.Setup40)
                Case 35
                    ' Stored as Y or as an empty string, rather than as Y or N.
                    CurrentSetup.Setup35 = ""
                    If UCase(Trim(Value)) = "Y" Then CurrentSetup.Setup35 = "Y"
                    XmlMake(doc, pnode, cNode, Attr, "Setup35", CurrentSetup.Setup35)
                Case 36
                    CurrentSetup.Setup34 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup34", CurrentSetup.Setup34)
                Case 37
                    CurrentSetup.Setup43 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup43", CurrentSetup.Setup43)
                Case 38
                    CurrentSetup.Setup244 = Left(Value, 1)
                    CurrentSetup.Setup243 = Mid(Value, 3, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup244", CurrentSetup.Setup244)
                    XmlMake(doc, pnode, cNode, Attr, "Setup243", CurrentSetup.Setup243)
                Case 39
                    CurrentSetup.Setup1 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup1", CurrentSetup.Setup1)
                Case 40
                    CurrentSetup.ChurbangPrtProg = Value
                    XmlMake(doc, pnode, cNode, Attr, "ChurbangPrtProg", CurrentSetup.ChurbangPrtProg)
                Case 41
                    CurrentSetup.Gigan = Value
                    XmlMake(doc, pnode, cNode, Attr, "Gigan", CurrentSetup.Gigan)
                Case 42
                    CurrentSetup.KichoGum0 = Value
                    XmlMake(doc, pnode, cNode, Attr, "KichoGum0", CurrentSetup.KichoGum0)
                Case 43
                    CurrentSetup.KichoGum1 = Value
                    XmlMake(doc, pnode, cNode, Attr, "KichoGum1", CurrentSetup.KichoGum1)
                Case 44
                    CurrentSetup.KichoGum2 = Value
                    XmlMake(doc, pnode, cNode, Attr, "KichoGum2", CurrentSetup.KichoGum2)
                Case 45
                    CurrentSetup.KichoGum3 = Value
                    XmlMake(doc, pnode, cNode, Attr, "KichoGum3", CurrentSetup.KichoGum3)
                Case 46
                    CurrentSetup.KichoGum4 = Value
                    XmlMake(doc, pnode, cNode, Attr, "KichoGum4", CurrentSetup.KichoGum4)
                Case 47
                    CurrentSetup.KichoGum5 = Value
                    XmlMake(doc, pnode, cNode, Attr, "KichoGum5", CurrentSetup.KichoGum5)
                Case 48
                    CurrentSetup.KichoGum6 = Value
                    XmlMake(doc, pnode, cNode, Attr, "KichoGum6", CurrentSetup.KichoGum6)
                Case 49
                    CurrentSetup.KichoGum7 = Value
                    XmlMake(doc, pnode, cNode, Attr, "KichoGum7", CurrentSetup.KichoGum7)
                Case 50
                    CurrentSetup.KichoGum8 = Value
                    XmlMake(doc, pnode, cNode, Attr, "KichoGum8", CurrentSetup.KichoGum8)
                Case 51
                    CurrentSetup.KichoGum9 = Value
                    XmlMake(doc, pnode, cNode, Attr, "KichoGum9", CurrentSetup.KichoGum9)
                Case 52 '환자정보 주소선택
                    CurrentSetup.Setup7 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup7", CurrentSetup.Setup7)
                Case 53 '환자정보 mail 선택
                    CurrentSetup.Setup24 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup24", CurrentSetup.Setup24)
                Case 54 '환자정보 질병관리등록
                    CurrentSetup.Setup23 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup23", CurrentSetup.Setup23)
                Case 55
                    ' Only the first character counts, so Yes also turns it on.
                    If Left(UCase(Trim(Value)), 1) = "Y" Then
                        CurrentSetup.Setup6 = "Y"
                    Else
                        CurrentSetup.Setup6 = "N"
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "Setup6", CurrentSetup.Setup6)
                Case 56
                    ' The flag comes from the first character of the trimmed value. Positions 3
                    ' and 5 are taken from the untrimmed value and then trimmed, so a blank
                    ' position gives an empty string.
                    If UCase(Left(Trim(Value), 1)) = "Y" Then
                        CurrentSetup.DDDispYN = True
                    Else
                        CurrentSetup.DDDispYN = False
                    End If
                    CurrentSetup.Setup85 = Trim(Mid(Value, 3, 1))
                    CurrentSetup.Setup166 = Trim(Mid(Value, 5, 1))
                    XmlMake(doc, pnode, cNode, Attr, "DDDispYN", CurrentSetup.DDDispYN)
                    XmlMake(doc, pnode, cNode, Attr, "Setup85", CurrentSetup.Setup85)
                    XmlMake(doc, pnode, cNode, Attr, "Setup166", CurrentSetup.Setup166)
                Case 57 '진료창 번호, 개월수(콤마), 소견
                    ' Split always yields at least one item, so Temp(0) always exists. The other
                    ' items are read only when present; a missing one leaves the field's earlier
                    ' value in place for the checks below.
                    Dim Temp() As String
                    Temp = Split(Value, ",")
                    CurrentSetup.WeekChurbang = Temp(0)
                    If UBound(Temp) >= 1 Then CurrentSetup.Setup103 = Temp(1)
                    If UBound(Temp) >= 2 Then CurrentSetup.Setup53 = Temp(2)
                    If UBound(Temp) >= 3 Then CurrentSetup.GonghyuRepeat = (Temp(3) = "Y")
                    ' Numeric values are padded to two digits, so 8 becomes 08 and 12 stays 12;
                    ' anything else falls back to 08.
                    If IsNumeric(CurrentSetup.Setup103) Then
                        CurrentSetup.Setup103 = Format(Val(CurrentSetup.Setup103), "00")
                    Else
                        CurrentSetup.Setup103 = "08"
                    End If
                    ' Val turns an eight-digit yyyymmdd value into a number, the pattern inserts
                    ' dashes, and IsDate checks the result. A short value such as 12 becomes
                    ' 0000-00-12, which is not a date, so it gets the fixed default on the next
                    ' line, as does a blank value.
                    If Not IsDate(Format(Val(CurrentSetup.Setup53), "0000-00-00")) Or Trim(CurrentSetup.Setup53) = "" Then
                        CurrentSetup.Setup53 = "19950101"
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "WeekChurbang", CurrentSetup.WeekChurbang)
                    XmlMake(doc, pnode, cNode, Attr, "Setup103", CurrentSetup.Setup103)
                    XmlMake(doc, pnode, cNode, Attr, "Setup53", CurrentSetup.Setup53)
                Case 58
                    CurrentSetup.Setup5 = Value
                    ' Colons are dropped before the numeric test, so a time such as 09:30 is kept,
                    ' while blank or non-numeric text becomes empty.
                    If Not IsNumeric(Replace(CurrentSetup.Setup5, ":", "")) Then CurrentSetup.Setup5 = ""
                    XmlMake(doc, pnode, cNode, Attr, "Setup5", CurrentSetup.Setup5)
                Case 59
                    ' This compares case-sensitively: a lower-case "y" reads as False. The same
                    ' holds for the tests of rows 216 to 223.
                    CurrentSetup.YeyakNotAuto = (Left(Value, 1) = "Y")
                Case 60
                    CurrentSetup.Setup9 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup9", CurrentSetup.Setup9)
                Case 61
                    ' Rows 61 to 64 and row 66 need the whole trimmed value to be Y, so YES or Y,N
                    ' turns them off. Row 65 reads positions 1 and 3 instead.
                    If UCase(Trim(Value)) = "Y" Then
                        CurrentSetup.YakukYn = True
                    Else
                        CurrentSetup.YakukYn = False
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "YakukYn", CurrentSetup.YakukYn)
                Case 62
                    If UCase(Trim(Value)) = "Y" Then
                        CurrentSetup.JusasilYn = True
                    Else
                        CurrentSetup.JusasilYn = False
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "JusasilYn", CurrentSetup.JusasilYn)
                Case 63
                    If UCase(Trim(Value)) = "Y" Then
                        CurrentSetup.GumsasilYn = True
                    Else
                        CurrentSetup.GumsasilYn = False
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "GumsasilYn", CurrentSetup.GumsasilYn)
                Case 64
                    If UCase(Trim(Value)) = "Y" Then
                        CurrentSetup.IhakYn = True
                    Else
                        CurrentSetup.IhakYn = False
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "IhakYn", CurrentSetup.IhakYn)
                Case 65
                    If Left(UCase(Trim(Value)), 1) = "Y" Then
                        CurrentSetup.XrayYn = True
                    Else
                        CurrentSetup.XrayYn = False
                    End If
                    If Mid(UCase(Trim(Value)), 3, 1) = "Y" Then
                        CurrentSetup.SanjaeYn = True
                    Else
                        CurrentSetup.SanjaeYn = False
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "XrayYn", CurrentSetup.XrayYn)
                    XmlMake(doc, pnode, cNode, Attr, "SanjaeYn", CurrentSetup.SanjaeYn)
                Case 66
                    If UCase(Trim(Value)) = "Y" Then
                        CurrentSetup.PandokYn = True
                    Else
                        CurrentSetup.PandokYn = False
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "PandokYn", CurrentSetup.PandokYn)
                Case 67 '검사실 콤보박스 기본값
                    CurrentSetup.Setup21 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup21", CurrentSetup.Setup21)
                Case 68 '지원데이타 체크시 데이타확인창 연관테이블
                    ' Item 0 is kept as text, and item 1 becomes a flag that needs an exact Y;
                    ' only Setup22 goes into the XML.
                    CurrentSetup.Setup22 = getValue(Value, 0)
                    CurrentSetup.지원데이타체크_향정마약만 = (getValue(Value, 1) = "Y")
                    XmlMake(doc, pnode, cNode, Attr, "Setup22", CurrentSetup.Setup22)
                Case 69 '환자차트 사용여부
                    If UCase(Trim(Value)) = "Y" Then
                        CurrentSetup.ChimguUse = True
                    Else
                        CurrentSetup.ChimguUse = False
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "ChimguUse", CurrentSetup.ChimguUse)
                Case 70 '접수도 미리캐쉬연계 로그인
                    CurrentSetup.Setup20 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup20", CurrentSetup.Setup20)
                Case 71 '미리캐쉬인증자동화 사업자Seq
                    CurrentSetup.Setup29 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup29", CurrentSetup.Setup29)
                Case 72 '자동/ 수동 캡쳐 이동 방식
                    CurrentSetup.Setup51 = Left(Value, 1)
                    CurrentSetup.Setup228 = Mid(Value, 3, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup51", CurrentSetup.Setup51)
                    XmlMake(doc, pnode, cNode, Attr, "Setup228", CurrentSetup.Setup228)
                Case 73 '번갈아가며 제거활성화하여 전송 (1번)
                    CurrentSetup.Setup52 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup52", CurrentSetup.Setup52)
                Case 75 '환자명 열1에 보이기(1번)
                    CurrentSetup.Setup54 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup54", CurrentSetup.Setup54)
                Case 76 '사용자설정의 순서번호 사용하기
                    CurrentSetup.Setup55 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup55", CurrentSetup.Setup55)

                Case 77 '재고입력창에서 사용하기(2번)
                    CurrentSetup.JaegoYn = False
                    If UCase(Left(Value, 1)) = "Y" Then CurrentSetup.JaegoYn = True
                    CurrentSetup.Setup227 = Mid(Value, 3, 1)
                    XmlMake(doc, pnode, cNode, Attr, "JaegoYn", CurrentSetup.JaegoYn)
                    XmlMake(doc, pnode, cNode, Attr, "Setup227", CurrentSetup.Setup227)
                Case 78 '수가입력창은 화자상태를 입력상태로 둡니다 (4번)
                    CurrentSetup.Setup60 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup60", CurrentSetup.Setup60)
                Case 79 '유형을 제거하지 마십시오 (5번)
                    CurrentSetup.Setup62 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup62", CurrentSetup.Setup62)
                Case 80 '반복사용기능추가(승인설계보류)
                    CurrentSetup.Setup63 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup63", CurrentSetup.Setup63)
                Case 81 '진료유형사용
                    ' Setup161, Setup178 and DUR_PRNCheck are read only when Setup64 is not Y.
                    ' Setup161 and Setup178 are cleared first, but DUR_PRNCheck is not, so with
                    ' Setup64 Y it keeps whatever it held before.
                    CurrentSetup.Setup64 = getValue(Value, 0)
                    CurrentSetup.Setup161 = ""
                    CurrentSetup.Setup178 = ""
                    If UCase(CurrentSetup.Setup64) <> "Y" Then
                        CurrentSetup.Setup161 = getValue(Value, 1)
                        CurrentSetup.Setup178 = getValue(Value, 3)
                        CurrentSetup.DUR_PRNCheck = (getValue(Value, 4) = "Y")
                    End If

                    XmlMake(doc, pnode, cNode, Attr, "Setup64", CurrentSetup.Setup64)
                    XmlMake(doc, pnode, cNode, Attr, "Setup161", CurrentSetup.Setup161)
                    XmlMake(doc, pnode, cNode, Attr, "Setup178", CurrentSetup.Setup178)
                Case 82 '퇴사/입사 날짜 활성화.(10번)
                    CurrentSetup.Setup65 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup65", CurrentSetup.Setup65)
                Case 83 '주진단 <<입력 유형추가(24시간 복막투석용)>>
                    CurrentSetup.Setup66 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup66", CurrentSetup.Setup66)
                Case 84 '상병명 수가입력창에추가(4번)
                    CurrentSetup.Setup67 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup67", CurrentSetup.Setup67)
                Case 85 '환자정보 입력보험탭 및 질병관리탭과 연동
                    CurrentSetup.Setup68 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup68", CurrentSetup.Setup68)
                Case 86 '환자정보 주소란 제거
                    CurrentSetup.Setup69 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup69", CurrentSetup.Setup69)
                Case 87 '환자정보입력 증빙확인서 출력 자동 체크
                    CurrentSetup.Setup72 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup72", CurrentSetup.Setup72)
                Case 89 '스탬프사용 사용여부 설정스탬프 출력처에 도장출력
                    CurrentSetup.Setup75 = Left(Value, 1)
                    CurrentSetup.Setup102 = Mid(Value, 3, 1)
                    CurrentSetup.Setup175 = Mid(Value, 5, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup75", CurrentSetup.Setup75)
                    XmlMake(doc, pnode, cNode, Attr, "Setup102", CurrentSetup.Setup102)
                    XmlMake(doc, pnode, cNode, Attr, "Setup175", CurrentSetup.Setup175)
                Case 90 '수가약 확인 출력물 증빙 출력시 금액 미출력 사용설정(33번)
                    CurrentSetup.Setup79 = Left(Value, 1)
                    CurrentSetup.Setup205 = Mid(Value, 3, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup79", CurrentSetup.Setup79)
                    XmlMake(doc, pnode, cNode, Attr, "Setup205", CurrentSetup.Setup205)
                Case 91 '재진예약시 내원날짜로 (15번)
                    CurrentSetup.Setup83 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup83", CurrentSetup.Setup83)
                Case 92 '음성녹음 날짜추가
                    CurrentSetup.Setup84 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup84", CurrentSetup.Setup84)
                Case 93 '수가약 처방 삭제시 연결된 시술정보 모두 삭제
                    CurrentSetup.Setup86 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup86", CurrentSetup.Setup86)
                Case 94 '대기실동영상시작일
                    CurrentSetup.Setup91 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup91", CurrentSetup.Setup91)
                Case 95 '완료색지정
                    CurrentSetup.Setup93 = Value
                    ' Anything but 1 after trimming becomes 0.
                    If Trim(CurrentSetup.Setup93) <> "1" Then CurrentSetup.Setup93 = "0"
                    XmlMake(doc, pnode, cNode, Attr, "Setup93", CurrentSetup.Setup93)
                Case 96 '식대건설사업자자동적용 (풀입력, 휴가, 주말및공휴일) / installDate
                    ' Position 1 is Setup100, and the eight characters from position 3 form
                    ' accTypeDate, which is not in the XML.
                    CurrentSetup.Setup100 = Left(Value, 1)
                    CurrentSetup.accTypeDate = Mid(Value, 3, 8)
                    XmlMake(doc, pnode, cNode, Attr, "Setup100", CurrentSetup.Setup100)
                Case 97 '지원데이타 Dir 정보
                    CurrentSetup.ChungDir = Value
                    XmlMake(doc, pnode, cNode, Attr, "ChungDir", CurrentSetup.ChungDir)
                Case 98 '치료상환재료대NON수가일괄추가
                    CurrentSetup.Setup59 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup59", CurrentSetup.Setup59)
                Case 99 '고객정보
                    CurrentSetup.InstallDate = Value
                    XmlMake(doc, pnode, cNode, Attr, "InstallDate", CurrentSetup.InstallDate)
                Case 100 '다음세미나날짜
                    CurrentSetup.CheckDate = Value
                    XmlMake(doc, pnode, cNode, Attr, "CheckDate", CurrentSetup.CheckDate)
                Case 101 '전산화문서 사용
                    ' Setup95 is kept only when it is 2 to 5 and becomes 1 otherwise. Setup3 needs
                    ' both its own Y and a Setup95 of 2, so it must be computed after Setup95. The
                    ' Y checks here upper-case the value but store the original, so y passes and
                    ' is stored as y.
                    CurrentSetup.Setup95 = Left(Value, 1)
                    If Trim(CurrentSetup.Setup95) <> "2" And Trim(CurrentSetup.Setup95) <> "3" And Trim(CurrentSetup.Setup95) <> "4" And Trim(CurrentSetup.Setup95) <> "5" Then
                        CurrentSetup.Setup95 = "1"
                    End If
                    CurrentSetup.Setup3 = Mid(Value, 3, 1)
                    If UCase(CurrentSetup.Setup3) <> "Y" Or Trim(CurrentSetup.Setup95) <> "2" Then CurrentSetup.Setup3 = "N"
                    CurrentSetup.Setup230 = Mid(Value, 5, 1)
                    If UCase(CurrentSetup.Setup230) <> "Y" Then CurrentSetup.Setup230 = "N"
                    CurrentSetup.Setup112 = Mid(Value, 7, 1)
                    If UCase(CurrentSetup.Setup112) <> "Y" Then CurrentSetup.Setup112 = "N"
                    XmlMake(doc, pnode, cNode, Attr, "Setup95", CurrentSetup.Setup95)
                    XmlMake(doc, pnode, cNode, Attr, "Setup3", CurrentSetup.Setup3)
                    XmlMake(doc, pnode, cNode, Attr, "Setup230", CurrentSetup.Setup230)
                    XmlMake(doc, pnode, cNode, Attr, "Setup112", CurrentSetup.Setup112)
                Case 102
                    CurrentSetup.Setup96 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup96", CurrentSetup.Setup96)
                Case 103
                    CurrentSetup.Setup97 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup97", CurrentSetup.Setup97)
                Case 104
                    CurrentSetup.Setup98 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup98", CurrentSetup.Setup98)
                Case 105
                    CurrentSetup.TongjiPrt = Value
                    XmlMake(doc, pnode, cNode, Attr, "TongjiPrt", CurrentSetup.TongjiPrt)
                Case 106 'Vital경로
                    CurrentSetup.VitalPrt = Value
                    XmlMake(doc, pnode, cNode, Attr, "VitalPrt", CurrentSetup.VitalPrt)
                Case 107 '간호사정표경로
                    CurrentSetup.NursePrt = Value
                    XmlMake(doc, pnode, cNode, Attr, "NursePrt", CurrentSetup.NursePrt)
                Case 108 '투약전수술경로
                    CurrentSetup.ToyakjusaPrt = Value
                    XmlMake(doc, pnode, cNode, Attr, "ToyakjusaPrt", CurrentSetup.ToyakjusaPrt)
                Case 109 '투석투약처방경로
                    CurrentSetup.TewonYoyakPrt = Value
                    XmlMake(doc, pnode, cNode, Attr, "TewonYoyakPrt", CurrentSetup.TewonYoyakPrt)
                Case 110 'Setup101
                    CurrentSetup.Setup101 = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "Setup101", CurrentSetup.Setup101)
                Case 111 'Setup104, Setup106
                    ' Both parts come from the trimmed value. The date part is eight characters
                    ' from position 3, and it is replaced by the fixed default when it is not a
                    ' valid yyyymmdd.
                    CurrentSetup.Setup104 = Left(Trim(Value), 1)
                    CurrentSetup.Setup106 = Mid(Trim(Value), 3, 8)
                    If Not IsDate(Format(Val(CurrentSetup.Setup106), "0000-00-00")) Then
                        CurrentSetup.Setup106 = "20050630"
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "Setup104", CurrentSetup.Setup104)
                    XmlMake(doc, pnode, cNode, Attr, "Setup106", CurrentSetup.Setup106)
                Case 112 'Setup105
                    CurrentSetup.Setup105 = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "Setup105", CurrentSetup.Setup105)
                Case 113 'Setup107
                    CurrentSetup.Setup107 = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "Setup107", CurrentSetup.Setup107)
                Case 114 'Setup108
                    CurrentSetup.Setup108 = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "Setup108", CurrentSetup.Setup108)
                Case 115 'Setup110
                    CurrentSetup.Setup110 = Left(Value, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup110", CurrentSetup.Setup110)
                Case 116 'Setup115, Setup116
                    CurrentSetup.Setup115 = Left(Value, 1)
                    ' Two characters from position 3 become a number capped at 7: Y,03 gives 3,
                    ' Y,12 gives 7 and Y,ab gives 7. Only the upper bound is enforced.
                    CurrentSetup.Setup116 = Mid(Value, 3, 2)
                    If Not IsNumeric(CurrentSetup.Setup116) Then CurrentSetup.Setup116 = 7
                    If IsNumeric(CurrentSetup.Setup116) Then CurrentSetup.Setup116 = CShort(CurrentSetup.Setup116)
                    If CurrentSetup.Setup116 > 7 Then CurrentSetup.Setup116 = 7
                    XmlMake(doc, pnode, cNode, Attr, "Setup115", CurrentSetup.Setup115)
                    XmlMake(doc, pnode, cNode, Attr, "Setup116", CurrentSetup.Setup116)
                Case 117 'Setup117
                    CurrentSetup.Setup117 = Left(Value, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup117", CurrentSetup.Setup117)
                Case 118 'Setup119, Setup120
                    CurrentSetup.Setup119 = Left(Value, 1)
                    CurrentSetup.Setup120 = Mid(Value, 3, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup119", CurrentSetup.Setup119)
                    XmlMake(doc, pnode, cNode, Attr, "Setup120", CurrentSetup.Setup120)
                Case 119 'Setup121
                    CurrentSetup.Setup121 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup121", CurrentSetup.Setup121)
                Case 120 'Setup122, Setup189
                    ' Setup189, Setup216 and Setup217 start as N, N and empty. They are read from
                    ' positions 3, 5 and 7 onward only when Setup122 is Y in either case.
                    CurrentSetup.Setup122 = Mid(Value, 1, 1)
                    CurrentSetup.Setup189 = "N"
                    CurrentSetup.Setup216 = "N"
                    CurrentSetup.Setup217 = ""
                    If UCase(CurrentSetup.Setup122) = "Y" Then
                        CurrentSetup.Setup189 = Mid(Value, 3, 1)
                        CurrentSetup.Setup216 = Mid(Value, 5, 1)
                        CurrentSetup.Setup217 = Trim(Mid(Value, 7))
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "Setup122", CurrentSetup.Setup122)
                    XmlMake(doc, pnode, cNode, Attr, "Setup189", CurrentSetup.Setup189)
                    XmlMake(doc, pnode, cNode, Attr, "Setup216", CurrentSetup.Setup216)
                    XmlMake(doc, pnode, cNode, Attr, "Setup217", CurrentSetup.Setup217)
                Case 121 'Setup123, Setup124
                    CurrentSetup.Setup123 = Left(Value, 1)
                    CurrentSetup.Setup124 = Trim(Mid(Value, 3))
                    XmlMake(doc, pnode, cNode, Attr, "Setup123", CurrentSetup.Setup123)
                    XmlMake(doc, pnode, cNode, Attr, "Setup124", CurrentSetup.Setup124)
                Case 122 'Setup125, Setup126
                    CurrentSetup.Setup125 = Left(Value, 1)
                    CurrentSetup.Setup126 = Mid(Value, 3, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup125", CurrentSetup.Setup125)
                    XmlMake(doc, pnode, cNode, Attr, "Setup126", CurrentSetup.Setup126)
                Case 123
                    CurrentSetup.Setup130 = Left(Value, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup130", CurrentSetup.Setup130)
                Case 124
                    CurrentSetup.Setup134 = Left(Value, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup134", CurrentSetup.Setup134)
                Case 125
                    CurrentSetup.Setup141 = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "Setup141", CurrentSetup.Setup141)
                Case 126
                    CurrentSetup.Setup142 = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "Setup142", CurrentSetup.Setup142)
                Case 127 'Setup143, Setup144
                    ' Setup188 at position 5 is compared as text, so only the single characters 1
                    ' to 7 are kept and anything else becomes 0. JVMOnlyJusa and JVMWeyong come
                    ' from comma items 4 and 5 and are not in the XML.
                    CurrentSetup.Setup143 = Left(Value, 1)
                    CurrentSetup.Setup144 = Mid(Value, 3, 1)
                    CurrentSetup.Setup188 = Mid(Value, 5, 1)
                    If Trim(CurrentSetup.Setup188) < "1" Or Trim(CurrentSetup.Setup188) > "7" Then
                        CurrentSetup.Setup188 = "0"
                    End If
                    CurrentSetup.Setup140 = Mid(Value, 7, 1)
                    CurrentSetup.JVMOnlyJusa = (getValue(Value, 4) = "Y")
                    CurrentSetup.JVMWeyong = (getValue(Value, 5) = "Y")
                    XmlMake(doc, pnode, cNode, Attr, "Setup143", CurrentSetup.Setup143)
                    XmlMake(doc, pnode, cNode, Attr, "Setup144", CurrentSetup.Setup144)
                    XmlMake(doc, pnode, cNode, Attr, "Setup188", CurrentSetup.Setup188)
                    XmlMake(doc, pnode, cNode, Attr, "Setup140", CurrentSetup.Setup140)
                Case 128 'Setup150
                    CurrentSetup.Setup150 = Left(Value, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup150", CurrentSetup.Setup150)
                Case 129 'Setup152
                    CurrentSetup.Setup152 = Left(Value, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup152", CurrentSetup.Setup152)
                Case 130 'Setup154
                    CurrentSetup.Setup154 = Left(Value, 1)
                    ' Rows 130 and 131 keep only 1 or 2 and turn anything else into 0.
                    If Trim(CurrentSetup.Setup154) <> "1" And Trim(CurrentSetup.Setup154) <> "2" Then
                        CurrentSetup.Setup154 = "0"
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "Setup154", CurrentSetup.Setup154)
                Case 131 'Setup155
                    CurrentSetup.Setup155 = Left(Value, 1)
                    If Trim(CurrentSetup.Setup155) <> "1" And Trim(CurrentSetup.Setup155) <> "2" Then
                        CurrentSetup.Setup155 = "0"
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "Setup155", CurrentSetup.Setup155)
                Case 132 'Setup158
                    CurrentSetup.Setup158 = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "Setup158", CurrentSetup.Setup158)
                Case 133 'Setup238, Setup239, Setup50
                    ' When the first character is not Y in either case, all three fields are
                    ' cleared. Otherwise, the eight characters from position 3 must form a valid
                    ' yyyymmdd or become the fixed default, and position 12 holds Setup50.
                    CurrentSetup.Setup238 = Left(Value, 1)
                    CurrentSetup.Setup239 = Trim(Mid(Value, 3, 8))
                    CurrentSetup.Setup50 = Mid(Value, 12, 1)
                    If UCase(CurrentSetup.Setup238) <> "Y" Then
                        CurrentSetup.Setup238 = ""
                        CurrentSetup.Setup239 = ""
                        CurrentSetup.Setup50 = ""
                    Else
                        If Not IsDate(Format(Val(CurrentSetup.Setup239), "0000-00-00")) Then
                            CurrentSetup.Setup239 = "20091227"
                        End If
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "Setup238", CurrentSetup.Setup238)
                    XmlMake(doc, pnode, cNode, Attr, "Setup239", CurrentSetup.Setup239)
                    XmlMake(doc, pnode, cNode, Attr, "Setup50", CurrentSetup.Setup50)
                Case 134 'Setup163
                    CurrentSetup.Setup163 = Left(Trim(Value), 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup163", CurrentSetup.Setup163)
                Case 135 'Setup164
                    CurrentSetup.Setup164 = Left(Trim(Value), 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup164", CurrentSetup.Setup164)
                Case 136 'Setup167
                    CurrentSetup.Setup167 = Left(Trim(Value), 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup167", CurrentSetup.Setup167)
                Case 137 'Setup172
                    CurrentSetup.Setup172 = Left(Trim(Value), 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup172", CurrentSetup.Setup172)
                Case 138 'Setup173
                    CurrentSetup.Setup173 = Left(Trim(Value), 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup173", CurrentSetup.Setup173)
                Case 140 'Setup183
                    Dim t = Split(Value, ",")
                    ' Item 0 is Setup183. Item 1, when present, sets GumsaSebuLock, which is not
                    ' in the XML.
                    CurrentSetup.Setup183 = t(0) : If UBound(t) >= 1 Then CurrentSetup.GumsaSebuLock = (UCase(t(1)) = "Y")
                    XmlMake(doc, pnode, cNode, Attr, "Setup183", CurrentSetup.Setup183)
                Case 142 'Setup179, Setup73
                    CurrentSetup.Setup179 = Left(Trim(Value), 1)
                    If Trim(CurrentSetup.Setup179) <> "2" Then CurrentSetup.Setup179 = "1"
                    ' This Setup73 replaces the one set from INI key 63, because the database rows
                    ' are read later. The XML then holds two Setup73 elements, with the INI one
                    ' first.
                    CurrentSetup.Setup73 = Mid(Trim(Value), 3, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup179", CurrentSetup.Setup179)
                    XmlMake(doc, pnode, cNode, Attr, "Setup73", CurrentSetup.Setup73)
                Case 143 'Setup185, Setup186
                    CurrentSetup.Setup185 = Left(Value, 1)
                    CurrentSetup.Setup186 = Trim(Mid(Value, 3))
                    XmlMake(doc, pnode, cNode, Attr, "Setup185", CurrentSetup.Setup185)
                    XmlMake(doc, pnode, cNode, Attr, "Setup186", CurrentSetup.Setup186)
                Case 144 'Setup190
                    CurrentSetup.Setup190 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup190", CurrentSetup.Setup190)
                Case 145 'Setup194
                    CurrentSetup.Setup194 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup194", CurrentSetup.Setup194)
                Case 146 'Setup195
                    CurrentSetup.Setup195 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup195", CurrentSetup.Setup195)
                Case 147 'Setup196
                    CurrentSetup.Setup196 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup196", CurrentSetup.Setup196)
                Case 148 'Setup197
                    CurrentSetup.Setup197 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup197", CurrentSetup.Setup197)
                Case 149 'Setup198
                    CurrentSetup.Setup198 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup198", CurrentSetup.Setup198)
                Case 150 'Setup202, Setup203, Setup231
                    ' Setup203 is the eight characters from position 3, and Setup231 is position
                    ' 12. Both are reset, to empty and 0, when Setup202 is not Y.
                    CurrentSetup.Setup202 = Left(Value, 1)
                    CurrentSetup.Setup203 = Mid(Value, 3, 8)
                    CurrentSetup.Setup231 = Mid(Value, 12, 1)
                    If UCase(CurrentSetup.Setup202) <> "Y" Then
                        CurrentSetup.Setup203 = ""
                        CurrentSetup.Setup231 = "0"
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "Setup202", CurrentSetup.Setup202)
                    XmlMake(doc, pnode, cNode, Attr, "Setup203", CurrentSetup.Setup203)
                    XmlMake(doc, pnode, cNode, Attr, "Setup231", CurrentSetup.Setup231)
                Case 151 'Setup206, Setup207, Setup58, Setup128, Setup177
                    Dim t = Split(Value, ",")

                    ' Seven comma items are read, and Setup177 takes item 4 with every Y replaced
                    ' by P. The two checks below run in this order: an unset Setup58 clears
                    ' Setup128, and then an unset Setup206 resets Setup207, Setup58, Setup128 and
                    ' Setup177, whatever they held. The last two flags are not in the XML.
                    CurrentSetup.Setup206 = GetOrDefault(t, 0)
                    CurrentSetup.Setup207 = GetOrDefault(t, 1)
                    CurrentSetup.Setup58 = GetOrDefault(t, 2)
                    CurrentSetup.Setup128 = GetOrDefault(t, 3)
                    CurrentSetup.Setup177 = (GetOrDefault(t, 4)?.Replace("Y", "P"))
                    CurrentSetup.ByEntryAlwaysShowDC = (GetOrDefault(t, 5) = "Y")
                    CurrentSetup.UnLock_ActingData = (GetOrDefault(t, 6) = "Y")
                    If UCase(CurrentSetup.Setup58) <> "Y" Then
                        CurrentSetup.Setup128 = ""
                    End If
                    If UCase(CurrentSetup.Setup206) <> "Y" Then
                        CurrentSetup.Setup207 = ""
                        CurrentSetup.Setup58 = "N"
                        CurrentSetup.Setup128 = ""
                        CurrentSetup.Setup177 = "N"
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "Setup206", CurrentSetup.Setup206)
                    XmlMake(doc, pnode, cNode, Attr, "Setup207", CurrentSetup.Setup207)
                    XmlMake(doc, pnode, cNode, Attr, "Setup58", CurrentSetup.Setup58)
                    XmlMake(doc, pnode, cNode, Attr, "Setup128", CurrentSetup.Setup128)
                    XmlMake(doc, pnode, cNode, Attr, "Setup177", CurrentSetup.Setup177)
                Case 152 'Setup208
                    CurrentSetup.Setup208 = Left(Value, 1)
                    ' Setup209 is everything from position 3, and it is cleared unless Setup208 is
                    ' Y in either case.
                    CurrentSetup.Setup209 = Mid(Value, 3)
                    If UCase(CurrentSetup.Setup208) <> "Y" Then
                        CurrentSetup.Setup209 = ""
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "Setup208", CurrentSetup.Setup208)
                    XmlMake(doc, pnode, cNode, Attr, "Setup209", CurrentSetup.Setup209)
                Case 153 '인터락연동설정
                    CurrentSetup.Setup211 = Value
                    ' Only the raw Setup211 goes into the XML. The four parts come from comma
                    ' items 0 to 3, and the two text parts are trimmed.
                    CurrentSetup.ir_use = (getValue(CurrentSetup.Setup211, 0) = "Y")
                    CurrentSetup.ir_id = Trim(getValue(CurrentSetup.Setup211, 1))
                    CurrentSetup.ir_pwd = Trim(getValue(CurrentSetup.Setup211, 2))
                    CurrentSetup.ir_test = (getValue(CurrentSetup.Setup211, 3) = "Y")
                    XmlMake(doc, pnode, cNode, Attr, "Setup211", CurrentSetup.Setup211)
                Case 154 '입력폼에서 최종 진료 일자 보류기능
                    CurrentSetup.Setup212 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup212", CurrentSetup.Setup212)
                Case 155 '환자정보 직업 2개까지 확장
                    CurrentSetup.Setup213 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup213", CurrentSetup.Setup213)
                Case 156 '환자정보 추가항목수정
                    CurrentSetup.Setup214 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup214", CurrentSetup.Setup214)
                Case 157 '환자정보입력 보험구분(삭제) 스플릿
                    CurrentSetup.Setup215 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup215", CurrentSetup.Setup215)
                Case 158 '입력폼에서 24시간 내원건 접수자동체크
                    CurrentSetup.Setup219 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup219", CurrentSetup.Setup219)
                Case 159 '차트메모창에서 대기실,원내환자 확인
                    CurrentSetup.Setup220 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup220", CurrentSetup.Setup220)
                Case 160 '명부환자색지정
                    CurrentSetup.Setup221 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup221", CurrentSetup.Setup221)
                Case 161 '환자정보입력변경이력
                    CurrentSetup.Setup222 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup222", CurrentSetup.Setup222)
                Case 162 '환자정보입력 비지정결혼의 경우 동반자 입력화면 반전 적용
                    CurrentSetup.Setup223 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup223", CurrentSetup.Setup223)
                Case 163 '공단EDI 접수취소후 재접수 제약 삭제옵션
                    CurrentSetup.Setup245 = Left(Value, 1)
                    ' Positions 1 and 3 are stored as they stand, without checks.
                    CurrentSetup.Setup14 = Mid(Value, 3, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup245", CurrentSetup.Setup245)
                    XmlMake(doc, pnode, cNode, Attr, "Setup14", CurrentSetup.Setup14)

                Case 164 '약효분류 검색범위 <<년도설정 추가>>
                    ' Setup162 is the four characters from position 3, compared as text. With a
                    ' first character of Y or P, upper case only, a value up to 2010 gets the
                    ' fixed default; a blank one counts as up to 2010. A later four-digit year
                    ' yyyy becomes yyyy0101. Any other first character clears both fields.
                    CurrentSetup.Setup242 = Left(Value, 1)
                    CurrentSetup.Setup162 = Mid(Value, 3, 4)
                    If Trim(CurrentSetup.Setup242) = "Y" Or Trim(CurrentSetup.Setup242) = "P" Then
                        If Trim(CurrentSetup.Setup162) <= "2010" Then
                            CurrentSetup.Setup162 = "20100101"
                        Else
                            CurrentSetup.Setup162 = CurrentSetup.Setup162 & "0101"
                        End If
                    Else
                        CurrentSetup.Setup242 = ""
                        CurrentSetup.Setup162 = ""
                    End If

                    XmlMake(doc, pnode, cNode, Attr, "Setup242", CurrentSetup.Setup242)
                    XmlMake(doc, pnode, cNode, Attr, "Setup162", CurrentSetup.Setup162)
                Case 165 '약효분류검색종료일
                    CurrentSetup.Setup229 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup229", CurrentSetup.Setup229)
                Case 168 '환자정보 추가항목표시여부
                    CurrentSetup.Setup232 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup232", CurrentSetup.Setup232)
                Case 169 '경과명 입력창 정보표시 설정
                    CurrentSetup.Setup234 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup234", CurrentSetup.Setup234)
                Case 170 '차블럭복사경과명 추가
                    CurrentSetup.Setup235 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup235", CurrentSetup.Setup235)
                Case 171 '환자정보화면 키패드 열기사용
                    CurrentSetup.Setup237 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup237", CurrentSetup.Setup237)
                Case 172 '환자정보화면 생년월일 취소제약 옵션
                    CurrentSetup.Setup187 = Mid(Value, 1, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup187", CurrentSetup.Setup187)
                Case 173 '환자구분 값저장 (선,경만 => 본원,경과,예약,기타)
                    CurrentSetup.Setup249 = Mid(Value, 1, 1)
                    CurrentSetup.Setup81 = Mid(Value, 3, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup249", CurrentSetup.Setup249)
                    XmlMake(doc, pnode, cNode, Attr, "Setup81", CurrentSetup.Setup81)
                Case 174 '보험자간 가입관리 사용 구분
                    ' Setup137 ends as Y or N, Setup138 as 0, 1 or 2, and Setup139 as 0 or 1. Each
                    ' is forced to its default when the character at its position is anything
                    ' else.
                    CurrentSetup.Setup137 = Left(Value, 1)
                    If UCase(CurrentSetup.Setup137) <> "Y" Then CurrentSetup.Setup137 = "N"
                    CurrentSetup.Setup138 = Mid(Value, 3, 1)
                    If Trim(CurrentSetup.Setup138) <> "1" And Trim(CurrentSetup.Setup138) <> "2" Then CurrentSetup.Setup138 = "0"
                    '0:안사용, 1:팝업창에서 조회, 2:메인에서 조회
                    CurrentSetup.Setup139 = Mid(Value, 5, 1)
                    If Trim(CurrentSetup.Setup139) <> "1" Then CurrentSetup.Setup139 = "0"
                    '0:수정버튼클릭시, 1:환자정보일부수정
                    XmlMake(doc, pnode, cNode, Attr, "Setup137", CurrentSetup.Setup137)
                    XmlMake(doc, pnode, cNode, Attr, "Setup138", CurrentSetup.Setup138)
                    XmlMake(doc, pnode, cNode, Attr, "Setup139", CurrentSetup.Setup139)

                Case 175 '미리캡슐 선택 출력 매수
                    CurrentSetup.Setup174 = Value
                    ' A Val below 1, which includes blank or non-numeric text, becomes 0.
                    If Val(CurrentSetup.Setup174) < 1 Then CurrentSetup.Setup174 = "0"
                    XmlMake(doc, pnode, cNode, Attr, "Setup174", CurrentSetup.Setup174)
                Case 176 '병명확인서 출력시 질병코드 보내기
                    CurrentSetup.ByungAllPrt = Value
                    XmlMake(doc, pnode, cNode, Attr, "ByungAllPrt", CurrentSetup.ByungAllPrt)
                Case 177 '메인창에 주요항목 출력
                    ' Item 0 must be 1 to 4 after trimming and becomes 0 otherwise. Item 1 is kept
                    ' as JuyoKwamok, which is not in the XML.
                    CurrentSetup.Setup191 = getValue(Value, 0)
                    Select Case Trim(CurrentSetup.Setup191)
                        Case "1", "2", "3", "4"
                        Case Else : CurrentSetup.Setup191 = "0"
                    End Select
                    CurrentSetup.JuyoKwamok = getValue(Value, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup191", CurrentSetup.Setup191)
                Case 178 '환자정보입력창에 안내배너 추가
                    CurrentSetup.Setup192 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup192", CurrentSetup.Setup192)
                Case 179 '배너값 setup
                    CurrentSetup.Setup247 = Value
                    XmlMake(doc, pnode, cNode, Attr, "Setup247", CurrentSetup.Setup247)
                Case 180 '사용, 0enter, enter표시자리수, 종료id, 1:항시로그인,2:셋업사용시로그인, 3:항시로그인취득
                    ' Setup30 is Y or N from position 1. Setup31 at position 3 becomes 0 unless
                    ' its Val is 1 to 3, and Setup32 at position 5 becomes 1 unless it is 2 or 3.
                    ' Positions 6 to 10 are not read, and Setup10 is everything from position 11.
                    CurrentSetup.Setup30 = Left(Value, 1)
                    If UCase(CurrentSetup.Setup30) <> "Y" Then CurrentSetup.Setup30 = "N"
                    CurrentSetup.Setup31 = Mid(Value, 3, 1)
                    If Val(CurrentSetup.Setup31) < 1 Or Val(CurrentSetup.Setup31) > 3 Then CurrentSetup.Setup31 = 0
                    CurrentSetup.Setup32 = Mid(Value, 5, 1)
                    If Trim(CurrentSetup.Setup32) < "2" Or Trim(CurrentSetup.Setup32) > "3" Then CurrentSetup.Setup32 = 1
                    CurrentSetup.Setup10 = Mid(Value, 11)
                    XmlMake(doc, pnode, cNode, Attr, "Setup30", CurrentSetup.Setup30)
                    XmlMake(doc, pnode, cNode, Attr, "Setup31", CurrentSetup.Setup31)
                    XmlMake(doc, pnode, cNode, Attr, "Setup32", CurrentSetup.Setup32)
                    XmlMake(doc, pnode, cNode, Attr, "Setup10", CurrentSetup.Setup10)
                Case 181
                    CurrentSetup.Setup131 = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "Setup131", CurrentSetup.Setup131)
                Case 182 '입력창front배너높이 현재 미사용
                    CurrentSetup.Setup132 = Trim(Value)
                    ' A blank, zero or non-numeric value is replaced by the fixed number.
                    If Val(CurrentSetup.Setup132) = 0 Then CurrentSetup.Setup132 = 7009
                    XmlMake(doc, pnode, cNode, Attr, "Setup132", CurrentSetup.Setup132)
                Case 183 '건보청구 설정
                    CurrentSetup.Setup133 = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "Setup133", CurrentSetup.Setup133)
                Case 184
                    ' Setup111 comes from the trimmed value and becomes 0 unless it is 1 to 3.
                    ' notDrugInfo, however, reads position 3 of the untrimmed value and needs an
                    ' upper-case Y.
                    CurrentSetup.Setup111 = Left(Trim(Value), 1)
                    If Val(CurrentSetup.Setup111) < 1 Or Val(CurrentSetup.Setup111) > 3 Then CurrentSetup.Setup111 = 0
                    XmlMake(doc, pnode, cNode, Attr, "Setup111", CurrentSetup.Setup111)
                    CurrentSetup.notDrugInfo = (Mid(Value, 3, 1) = "Y")
                    XmlMake(doc, pnode, cNode, Attr, "notDrugInfo", CurrentSetup.notDrugInfo)
                    '약제 정보 사용 안함

                Case 185 '예약시입력기준 / 퇴원일
                    CurrentSetup.Setup87 = Trim(Value)
                    ' Only an exact upper-case Y after trimming is kept; y and everything else
                    ' become N.
                    If CurrentSetup.Setup87 <> "Y" Then CurrentSetup.Setup87 = "N"
                    XmlMake(doc, pnode, cNode, Attr, "Setup87", CurrentSetup.Setup87)
                Case 186 '복막투석 투석액 정산 구분
                    CurrentSetup.Setup92 = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "Setup92", CurrentSetup.Setup92)
                Case 187 '재진예약시 대기순번 증가 방식
                    CurrentSetup.Setup199 = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "Setup199", CurrentSetup.Setup199)
                Case 188
                    CurrentSetup.Setup11 = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "Setup11", CurrentSetup.Setup11)
                Case 189
                    CurrentSetup.Setup12 = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "Setup12", CurrentSetup.Setup12)
                Case 190
                    CurrentSetup.Setup13 = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "Setup13", CurrentSetup.Setup13)
                Case 194
                    CurrentSetup.Setup15 = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "Setup15", CurrentSetup.Setup15)
                Case 195
                    CurrentSetup.Setup16 = Trim(Value)
                    ' A blank, zero or non-numeric value is replaced by the fixed number.
                    If Val(CurrentSetup.Setup16) = 0 Then CurrentSetup.Setup16 = "45901"
                    XmlMake(doc, pnode, cNode, Attr, "Setup16", CurrentSetup.Setup16)
                Case 196
                    CurrentSetup.Setup17 = Trim(Value)
                    ' Anything other than 0 or 1 after trimming becomes 2.
                    If Trim(CurrentSetup.Setup17) <> "0" And Trim(CurrentSetup.Setup17) <> "1" Then
                        CurrentSetup.Setup17 = "2"
                    End If
                    XmlMake(doc, pnode, cNode, Attr, "Setup17", CurrentSetup.Setup17)
                Case 197
                    ' Setup76 and Setup80 depend on Setup74, so these lines must stay in this
                    ' order. Setup76 keeps a value of 1 to 3 only when Setup74 is Y, and Setup80
                    ' keeps Y only when both are Y. Example: Y,2,Y,Y,N gives Setup74 Y, Setup76 2,
                    ' Setup80 Y, preCheckTest True and preCheckSelect False.
                    CurrentSetup.Setup74 = Left(Value, 1)
                    If UCase(CurrentSetup.Setup74) <> "Y" Then CurrentSetup.Setup74 = "N"
                    CurrentSetup.Setup76 = Mid(Value, 3, 1)
                    If UCase(CurrentSetup.Setup74) <> "Y" Or Val(CurrentSetup.Setup76) < 1 Or Val(CurrentSetup.Setup76) > 3 Then CurrentSetup.Setup76 = "0"
                    CurrentSetup.Setup80 = Mid(Value, 5, 1)
                    If UCase(CurrentSetup.Setup74) <> "Y" Or UCase(CurrentSetup.Setup80) <> "Y" Then CurrentSetup.Setup80 = "N"

                    ' The preCheck fields repeat the three settings above under other names and
                    ' add two flags from positions 7 and 9, each needing an upper-case Y. Only the
                    ' three Setup fields go into the XML.
                    CurrentSetup.preCheckTest = (Mid(Value, 7, 1) = "Y")
                    CurrentSetup.preCheckUsing = (CurrentSetup.Setup74 = "Y")
                    CurrentSetup.preCheckSite = CurrentSetup.Setup76
                    CurrentSetup.preCheckMethod = CurrentSetup.Setup80
                    CurrentSetup.preCheckSelect = (Mid(Value, 9, 1) = "Y")
                    XmlMake(doc, pnode, cNode, Attr, "Setup74", CurrentSetup.Setup74)
                    XmlMake(doc, pnode, cNode, Attr, "Setup76", CurrentSetup.Setup76)
                    XmlMake(doc, pnode, cNode, Attr, "Setup80", CurrentSetup.Setup80)
                Case 198
                    CurrentSetup.DrugBogoGubun = Left(Value, 1)
                    CurrentSetup.JojeLockGubun = Mid(Value, 3, 1)
                    XmlMake(doc, pnode, cNode, Attr, "DrugBogoGubun", CurrentSetup.DrugBogoGubun)
                    XmlMake(doc, pnode, cNode, Attr, "JojeLockGubun", CurrentSetup.JojeLockGubun)
                Case 199 '수가정산 보드창 하단요약안내문구 적용
                    ' The result is two characters: the flag, Y or N, followed by position 3 as it
                    ' stands. Example: Y,2 gives Y2, and x,2 gives N2.
                    CurrentSetup.Setup224 = Left(Value, 1)
                    If UCase(CurrentSetup.Setup224) <> "Y" Then CurrentSetup.Setup224 = "N"
                    CurrentSetup.Setup224 = CurrentSetup.Setup224 & Mid(Value, 3, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Setup224", CurrentSetup.Setup224)
                Case 200 '수가정산 보드창 하단요약안내문구 적용 삭제 우선적용보류
                    ' Setup226 and Setup241 are Y or N, from positions 1 and 3. ReadingSetting is
                    ' comma item 2 of the full value.
                    CurrentSetup.Setup226 = Mid(Value, 1, 1)
                    If UCase(CurrentSetup.Setup226) <> "Y" Then CurrentSetup.Setup226 = "N"
                    CurrentSetup.UseReading = (getValue(CurrentSetup.Setup226, 0) = "Y")
                    CurrentSetup.Setup241 = Mid(Value, 3, 1)
                    If UCase(CurrentSetup.Setup241) <> "Y" Then CurrentSetup.Setup241 = "N"
                    CurrentSetup.ReadingSetting = getValue(Value, 2)
                    XmlMake(doc, pnode, cNode, Attr, "Setup226", CurrentSetup.Setup226)
                    XmlMake(doc, pnode, cNode, Attr, "Setup241", CurrentSetup.Setup241)
                Case 201
                    '환자 총 방문횟수 사용(Y:총횟수(숫자),N:날짜)
                    CurrentSetup.Setup8 = Mid(Value, 1, 1)
                    If UCase(CurrentSetup.Setup8) <> "Y" Then CurrentSetup.Setup8 = "N"

                    XmlMake(doc, pnode, cNode, Attr, "Setup8", CurrentSetup.Setup8)
                Case 203 '입력폼에서 증상말머리 사용
                    CurrentSetup.Setup169 = Mid(Value, 1, 1)
                    If UCase(CurrentSetup.Setup169) <> "Y" Then CurrentSetup.Setup169 = "N"
                    ' Setup170 at position 3 is kept only when its Val is 1 or more and Setup169
                    ' is Y; otherwise it is emptied.
                    CurrentSetup.Setup170 = Mid(Value, 3, 1)
                    If Val(CurrentSetup.Setup170) < 1 Or UCase(CurrentSetup.Setup169) <> "Y" Then CurrentSetup.Setup170 = ""
                    XmlMake(doc, pnode, cNode, Attr, "Setup169", CurrentSetup.Setup169)
                    XmlMake(doc, pnode, cNode, Attr, "Setup170", CurrentSetup.Setup170)
                Case 204
                    CurrentSetup.Setup28 = Mid(Value, 1, 1)
                    ' Anything whose Val is not 1 to 4 becomes 0.
                    If Val(CurrentSetup.Setup28) < 1 Or Val(CurrentSetup.Setup28) > 4 Then CurrentSetup.Setup28 = 0
                    XmlMake(doc, pnode, cNode, Attr, "Setup28", CurrentSetup.Setup28)
                Case 205
                    ' Setup36, the text from position 3 on, is read only when the first character
                    ' is Y. Otherwise it stays empty and YoungsuPrt is N.
                    CurrentSetup.YoungsuPrt = Mid(Value, 1, 1)
                    If UCase(CurrentSetup.YoungsuPrt) <> "Y" Then CurrentSetup.YoungsuPrt = "N"
                    CurrentSetup.Setup36 = ""
                    If UCase(CurrentSetup.YoungsuPrt) = "Y" Then CurrentSetup.Setup36 = Trim(Mid(Value, 3))
                    XmlMake(doc, pnode, cNode, Attr, "YoungsuPrt", CurrentSetup.YoungsuPrt)
                    XmlMake(doc, pnode, cNode, Attr, "Setup36", CurrentSetup.Setup36)
                Case 206
                    CurrentSetup.Setup25 = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "Setup25", CurrentSetup.Setup25)
                Case 207
                    CurrentSetup.YoungsuPrtProg = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "YoungsuPrtProg", CurrentSetup.YoungsuPrtProg)
                Case 209
                    CurrentSetup.Setup251 = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "Setup251", CurrentSetup.Setup251)
                Case 210
                    CurrentSetup.FirstChart = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "FirstChart", CurrentSetup.FirstChart)
                Case 211
                    CurrentSetup.EntryFix = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "EntryFix", CurrentSetup.EntryFix)
                Case 212
                    CurrentSetup.JisiPickup = Trim(Value)
                    XmlMake(doc, pnode, cNode, Attr, "JisiPickup", CurrentSetup.JisiPickup)
                Case 213 'S심사입력공용사용
                    ' Rows 213 to 216, 218 and 219 set their fields without adding XML elements.
                    CurrentSetup.simsaInput = Trim(Value)
                Case 214 '차트명 앞에 선접 후접 예약
                    CurrentSetup.UseChuna = Trim(Value)
                Case 215 '간호업무 사용, DESC사용
                    ' GanhoGubun is the first character as it stands. GanhoDESC is True for y or Y
                    ' at position 3, unlike the exact-case tests of rows 218 to 221.
                    CurrentSetup.GanhoGubun = Left(Value, 1)
                    CurrentSetup.GanhoDESC = (UCase(Mid(Value, 3, 1)) = "Y")
                Case 216 '항시로그인, 진찰대기시간
                    ' Items 0 and 1 are kept as text, and item 2 becomes a flag that needs an
                    ' exact Y.
                    CurrentSetup.NewByEntry = getValue(Value, 0)
                    CurrentSetup.NewJinchal = getValue(Value, 1)
                    CurrentSetup.NewHJinchal = (getValue(Value, 2) = "Y")
                Case 218 '환자정보 입력 화면 tab 체크 로직
                    ' The flag is inverted: it is True unless the first character is an upper-case
                    ' Y, so a blank value also gives True.
                    CurrentSetup.TitleInfoSetting = (Left(Value, 1) <> "Y")
                Case 219 '공용양식 및 mmse사용
                    CurrentSetup.UseCommonForm = (Left(Value, 1) = "Y")
                    CurrentSetup.UseMMSE = (Mid(Value, 3, 1) = "Y")
                Case 220 '인터락 조치간병실입력완료시 접수자동연동 사용
                    CurrentSetup.AutoRegist = (Left(Value, 1) = "Y")
                    ' A flag at position 1 is followed by four more parts at positions 3, 5, 7 and
                    ' 9, as in Y,1,2,Y,3. The flags at positions 1 and 7 need an upper-case Y.
                    CurrentSetup.ARinterlockP = Mid(Value, 3, 1)
                    CurrentSetup.ARSaup = Mid(Value, 5, 1)
                    CurrentSetup.ARtest = (Mid(Value, 7, 1) = "Y")
                    CurrentSetup.ARykjupsu = Mid(Value, 9, 1)
                    XmlMake(doc, pnode, cNode, Attr, "AutoRegist", CurrentSetup.AutoRegist)
                    XmlMake(doc, pnode, cNode, Attr, "ARinterlockP", CurrentSetup.ARinterlockP)
                    XmlMake(doc, pnode, cNode, Attr, "ARSaup", CurrentSetup.ARSaup)
                    XmlMake(doc, pnode, cNode, Attr, "ARtest", CurrentSetup.ARtest)
                    XmlMake(doc, pnode, cNode, Attr, "ARykjupsu", CurrentSetup.ARykjupsu)
                Case 221 '키오스크 사용
                    CurrentSetup.Kiosk = (Left(Value, 1) = "Y")
                    ' The flag at position 1 needs an upper-case Y; positions 3 and 5 are stored
                    ' as they stand.
                    CurrentSetup.KioskinterlockP = Mid(Value, 3, 1)
                    CurrentSetup.KioskGubun = Mid(Value, 5, 1)
                    XmlMake(doc, pnode, cNode, Attr, "Kiosk", CurrentSetup.Kiosk)
                    XmlMake(doc, pnode, cNode, Attr, "KioskinterlockP", CurrentSetup.KioskinterlockP)
                    XmlMake(doc, pnode, cNode, Attr, "KioskGubun", CurrentSetup.KioskGubun)
                Case 222 '의료영상 연계 추가 cert id, cert pw
                    ' The two credential fields and their XML elements are set only when the
                    ' trimmed value has at least two comma items. Otherwise both fields keep their
                    ' earlier values and nothing is added to the XML.
                    Dim t = Split(Trim(Value), ",")
                    If t.Count > 1 Then
                        CurrentSetup.DdocdocCertID = t(0)
                        CurrentSetup.DdocdocCertPW = t(1)
                        XmlMake(doc, pnode, cNode, Attr, "DdocdocCertID", CurrentSetup.DdocdocCertID)
                        XmlMake(doc, pnode, cNode, Attr, "DdocdocCertPW", CurrentSetup.DdocdocCertPW)
                    End If
                Case 223 'ProfileKey 추가
                    ' The flag is taken from the first character every time. It reaches the XML,
                    ' together with item 1, only when the value contains a comma.
                    CurrentSetup.KakaoBizMsgUse = (Left(Value, 1) = "Y")
                    Dim t2 = Split(Value, ",")
                    If t2.Count > 1 Then
                        CurrentSetup.KakaoBizMsgProfileKey = t2(1)
                        XmlMake(doc, pnode, cNode, Attr, "KakaoBizMsgUse", CurrentSetup.KakaoBizMsgUse)
                        XmlMake(doc, pnode, cNode, Attr, "KakaoBizMsgProfileKey", CurrentSetup.KakaoBizMsgProfileKey)
                    End If

            End Select
        Next
        ' Releases the table once every row has been applied. xmlString is written only on this
        ' successful path.
        DtTable.Dispose()
        DtTable = Nothing

        ' OuterXml holds the declaration, then the Setup root with the INI elements before the
        ' database elements, all on one line without indentation.
        xmlString = doc.OuterXml
        doc = Nothing

        ' Returns the value of CurrentSetup; the field itself keeps these settings for later
        ' calls.
        Return CurrentSetup
    End Function

    ''' <summary>
    ''' Reads the per-unit rows into KwaSetups and builds an XML string with one 사업자N element per
    ''' unit. The connection must already be open, because this method only queries through
    ''' DB_SELECT, which changes the database on it. Call ConnectionOpen first when no open
    ''' connection exists.
    ''' </summary>
    Public Function SaupSetupRead(ByRef Con As MySqlConnection, Optional ByRef SetupPath As String = "", Optional ByRef MsgNonDisplay As Boolean = False, Optional ByRef xmlString As String = "") As KwaSuRec()
        Dim doc As XmlDocument = New XmlDocument()

        Dim declNode As XmlNode
        Dim pnode As XmlNode = Nothing
        Dim cnode As XmlNode = Nothing
        Dim cnode1 As XmlNode = Nothing
        Dim attr As XmlAttribute = Nothing

        Dim kwamok As Short
        Dim recno As Short
        Dim strValue As String
        Dim sQuery As String
        Dim DtTable As DataTable

        Dim prevKwamok As Short
        ' Uses the same path handling as SetupRead, except that the fallback is the executable's
        ' folder from loadPathSeek rather than eSetup.ini.
        SuPath = Trim(SetupPath)
        If Trim(SuPath) <> "" And Right(SuPath, 1) <> "\" Then SuPath = SuPath & "\"
        If Trim(SuPath) = "" Or Dir(SuPath, vbDirectory) = "" Then
            SuPath = loadPathSeek(My.Application.Info.DirectoryPath & "\")
        End If

        ' Starts each call with a new array of five slots, 0 to 4, so units from a previous call
        ' are dropped. The ReDim Preserve below then resizes it to each row's unit.
        ReDim KwaSetups(4)

        declNode = doc.CreateXmlDeclaration("1.0", "ks_c_5601-1987", "")
        doc.AppendChild(declNode)

        ' The range is compared as text on su_kwamok. The ordering by su_kwamok and then su_no is
        ' what lets the loop below open one element per unit and grow the array as the units rise.
        sQuery = "SELECT su_kwamok, su_no, su_value FROM cs2002.setup "
        sQuery = sQuery & " WHERE su_kwamok > '00' "
        sQuery = sQuery & " AND su_kwamok < '10' "
        sQuery = sQuery & " ORDER BY su_kwamok ASC, su_no ASC "
        DtTable = DB_SELECT(sQuery, Con)

        ' On an empty result, KwaSetups has already been replaced by the new five-slot array, and
        ' xmlString is left unchanged.
        If DtTable.Rows.Count = 0 Then
            MsgBox("환경설정(서버)을 확인하세요.", vbInformation, "예 시 회 사 (주)")
            DtTable = Nothing
            Return Nothing
        End If
        '사업자Setup요소 생성
        pnode = doc.CreateElement("사업자Setup")
        ' The root is appended only after rows are found, and each unit element is appended under
        ' it in the loop.
        doc.AppendChild(pnode)
        For Each DtRow As DataRow In DtTable.Rows
            ' The trimmed text converts to a Short, so 03 gives 3; a non-numeric unit throws.
            kwamok = Trim(DtRow("su_kwamok"))
            ' Sets the upper bound to the current unit while keeping the existing slots. Because
            ' units arrive in ascending order, the final upper bound is the highest unit present.
            ' With only units 1 and 2, the five slots from the ReDim above shrink to 0 to 2.
            ReDim Preserve KwaSetups(kwamok)
            ' A new element is opened only when the unit differs from the previous row's. This
            ' groups each unit's settings under one element only because the query sorts by
            ' su_kwamok. prevKwamok starts at 0, so the first row (unit 1 or above) always opens
            ' one. The name comes from the Short value: su_kwamok '03' becomes element "사업자3".
            If Not kwamok = prevKwamok Then cnode = doc.CreateElement("사업자" & kwamok) : pnode.AppendChild(cnode)
            recno = Trim(DtRow("su_no"))
            ' Trailing spaces are removed and every forward slash becomes a backslash, in every
            ' field, not only in paths. A NULL su_value fails the conversion to String and throws.
            strValue = Replace(RTrim(DtRow("su_value")), "/", "\")
            ' Each field is written into the slot for the row's unit and appended under that
            ' unit's element. Unlisted su_no values are skipped. A repeated su_no overwrites the
            ' field and adds a second element.
            Select Case recno
                Case 1 'Yoyangno
                    KwaSetups(kwamok).Yoyangno = strValue
                    XmlMake(doc, cnode, cnode1, attr, "Yoyangno", KwaSetups(kwamok).Yoyangno)
                Case 2 'SYoyangNo
                    KwaSetups(kwamok).SYoyangNo = strValue
                    XmlMake(doc, cnode, cnode1, attr, "SYoyangNo", KwaSetups(kwamok).SYoyangNo)
                Case 3 'Myung1
                    KwaSetups(kwamok).Myung1 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "Myung1", KwaSetups(kwamok).Myung1)
                Case 4 'Myung2
                    KwaSetups(kwamok).Myung2 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "Myung2", KwaSetups(kwamok).Myung2)
                Case 5 'SangHo
                    KwaSetups(kwamok).SangHo = strValue
                    XmlMake(doc, cnode, cnode1, attr, "SangHo", KwaSetups(kwamok).SangHo)
                Case 6 'Daepyo
                    KwaSetups(kwamok).Daepyo = strValue
                    XmlMake(doc, cnode, cnode1, attr, "Daepyo", KwaSetups(kwamok).Daepyo)
                Case 7 'SaupNo
                    KwaSetups(kwamok).SaupNo = strValue
                    XmlMake(doc, cnode, cnode1, attr, "SaupNo", KwaSetups(kwamok).SaupNo)
                Case 8 'TelNo
                    KwaSetups(kwamok).TelNo = strValue
                    XmlMake(doc, cnode, cnode1, attr, "TelNo", KwaSetups(kwamok).TelNo)
                Case 9 'FaxNo
                    KwaSetups(kwamok).FaxNo = strValue
                    XmlMake(doc, cnode, cnode1, attr, "FaxNo", KwaSetups(kwamok).FaxNo)
                Case 10 'EmailAddr
                    KwaSetups(kwamok).EmailAddr = strValue
                    XmlMake(doc, cnode, cnode1, attr, "EmailAddr", KwaSetups(kwamok).EmailAddr)
                Case 11 'PostNo
                    KwaSetups(kwamok).PostNo = strValue
                    XmlMake(doc, cnode, cnode1, attr, "PostNo", KwaSetups(kwamok).PostNo)
                Case 12 'Address
                    KwaSetups(kwamok).Address = strValue
                    XmlMake(doc, cnode, cnode1, attr, "Address", KwaSetups(kwamok).Address)
                Case 13 'JaboJongbyul
                    KwaSetups(kwamok).JaboJongbyul = strValue
                    XmlMake(doc, cnode, cnode1, attr, "JaboJongbyul", KwaSetups(kwamok).JaboJongbyul)
                Case 14 'Boho
                    KwaSetups(kwamok).Boho = strValue
                    XmlMake(doc, cnode, cnode1, attr, "Boho", KwaSetups(kwamok).Boho)
                Case 15 'Name
                    KwaSetups(kwamok).Name = strValue
                    XmlMake(doc, cnode, cnode1, attr, "Name", KwaSetups(kwamok).Name)
                Case 16 'MyunHeoNo
                    KwaSetups(kwamok).MyunHeoNo = strValue
                    XmlMake(doc, cnode, cnode1, attr, "MyunHeoNo", KwaSetups(kwamok).MyunHeoNo)
                Case 17 'Kwamok
                    KwaSetups(kwamok).Kwamok = strValue
                    XmlMake(doc, cnode, cnode1, attr, "Kwamok", KwaSetups(kwamok).Kwamok)
                Case 18 'Sahoi
                    KwaSetups(kwamok).Sahoiyn = strValue
                    XmlMake(doc, cnode, cnode1, attr, "Sahoiyn", KwaSetups(kwamok).Sahoiyn)
                Case 19 'Yaksayn
                    KwaSetups(kwamok).Yaksayn = strValue
                    XmlMake(doc, cnode, cnode1, attr, "Yaksayn", KwaSetups(kwamok).Yaksayn)
                Case 20 'EdiID
                    KwaSetups(kwamok).EdiID = strValue
                    XmlMake(doc, cnode, cnode1, attr, "EdiID", KwaSetups(kwamok).EdiID)
                Case 21 'EdiKey
                    KwaSetups(kwamok).EdiKey = strValue
                    XmlMake(doc, cnode, cnode1, attr, "EdiKey", KwaSetups(kwamok).EdiKey)
                Case 22 'EdiIngam
                    KwaSetups(kwamok).EdiIngam = strValue
                    XmlMake(doc, cnode, cnode1, attr, "EdiIngam", KwaSetups(kwamok).EdiIngam)
                Case 23 'EdiAcceptID
                    KwaSetups(kwamok).EdiAcceptID = strValue
                    XmlMake(doc, cnode, cnode1, attr, "EdiAcceptID", KwaSetups(kwamok).EdiAcceptID)
                Case 24 'ChungName
                    KwaSetups(kwamok).ChungName = strValue
                    XmlMake(doc, cnode, cnode1, attr, "ChungName", KwaSetups(kwamok).ChungName)
                Case 25 'ChungJuminNo
                    KwaSetups(kwamok).ChungJuminNo = strValue
                    XmlMake(doc, cnode, cnode1, attr, "ChungJuminNo", KwaSetups(kwamok).ChungJuminNo)
                Case 26 'kSetup4
                    KwaSetups(kwamok).kSetup4 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup4", KwaSetups(kwamok).kSetup4)
                Case 27 'kSetup5
                    KwaSetups(kwamok).kSetup5 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup5", KwaSetups(kwamok).kSetup5)
                Case 28 'kSetup6
                    KwaSetups(kwamok).kSetup6 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup6", KwaSetups(kwamok).kSetup6)
                Case 29 'kSetup7
                    KwaSetups(kwamok).kSetup7 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup7", KwaSetups(kwamok).kSetup7)
                Case 30 'kSetup8
                    KwaSetups(kwamok).kSetup8 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup8", KwaSetups(kwamok).kSetup8)
                Case 31 'kSetup10
                    '수가약처방_처방구분 설정
                    '1번째 자리만 사용
                    KwaSetups(kwamok).kSetup10 = Left(strValue, 1)
                    ' kSetup28 starts as N and is read from position 3 only when kSetup10 is L in
                    ' either case. It then becomes N unless it is Y in either case.
                    KwaSetups(kwamok).kSetup28 = "N"
                    If UCase(KwaSetups(kwamok).kSetup10) = "L" Then KwaSetups(kwamok).kSetup28 = Mid(strValue, 3, 1)
                    If UCase(KwaSetups(kwamok).kSetup28) <> "Y" Then KwaSetups(kwamok).kSetup28 = "N"
                    XmlMake(doc, cnode, cnode1, attr, "kSetup10", KwaSetups(kwamok).kSetup10)
                    XmlMake(doc, cnode, cnode1, attr, "kSetup28", KwaSetups(kwamok).kSetup28)
                Case 32 'kSetup11
                    KwaSetups(kwamok).kSetup11 = "N"
                    ' Because strValue was right-trimmed, a blank or all-space value becomes N.
                    If strValue <> "" Then KwaSetups(kwamok).kSetup11 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup11", KwaSetups(kwamok).kSetup11)
                Case 33 'Fdd
                    KwaSetups(kwamok).Fdd = strValue
                    XmlMake(doc, cnode, cnode1, attr, "Fdd", KwaSetups(kwamok).Fdd)
                Case 34 'BankNo
                    KwaSetups(kwamok).BankNo = strValue
                    XmlMake(doc, cnode, cnode1, attr, "BankNo", KwaSetups(kwamok).BankNo)
                Case 35 'Bank
                    KwaSetups(kwamok).Bank = strValue
                    XmlMake(doc, cnode, cnode1, attr, "Bank", KwaSetups(kwamok).Bank)
                Case 36 'BankName
                    KwaSetups(kwamok).BankName = strValue
                    XmlMake(doc, cnode, cnode1, attr, "BankName", KwaSetups(kwamok).BankName)
                Case 37
                    KwaSetups(kwamok).kSetup1 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup1", KwaSetups(kwamok).kSetup1)
                Case 38
                    KwaSetups(kwamok).kSetup2 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup2", KwaSetups(kwamok).kSetup2)
                Case 39
                    KwaSetups(kwamok).kSetup3 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup3", KwaSetups(kwamok).kSetup3)
                Case 42
                    KwaSetups(kwamok).kSetup9 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup9", KwaSetups(kwamok).kSetup9)
                Case 43
                    KwaSetups(kwamok).kSetup12 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup12", KwaSetups(kwamok).kSetup12)
                Case 44
                    KwaSetups(kwamok).kSetup13 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup13", KwaSetups(kwamok).kSetup13)
                Case 45
                    KwaSetups(kwamok).kSetup14 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup14", KwaSetups(kwamok).kSetup14)
                Case 46
                    KwaSetups(kwamok).kSetup15 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup15", KwaSetups(kwamok).kSetup15)
                Case 47
                    KwaSetups(kwamok).kSetup16 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup16", KwaSetups(kwamok).kSetup16)
                Case 48
                    KwaSetups(kwamok).kSetup17 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup17", KwaSetups(kwamok).kSetup17)
                Case 49
                    KwaSetups(kwamok).kSetup18 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup18", KwaSetups(kwamok).kSetup18)
                Case 50
                    KwaSetups(kwamok).kSetup19 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup19", KwaSetups(kwamok).kSetup19)
                Case 51
                    KwaSetups(kwamok).kSetup20 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup20", KwaSetups(kwamok).kSetup20)
                Case 52
                    KwaSetups(kwamok).kSetup21 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup21", KwaSetups(kwamok).kSetup21)
                Case 53
                    KwaSetups(kwamok).kSetup22 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup22", KwaSetups(kwamok).kSetup22)
                Case 54
                    KwaSetups(kwamok).kSetup29 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup29", KwaSetups(kwamok).kSetup29)
                Case 55
                    KwaSetups(kwamok).kSetup30 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup30", KwaSetups(kwamok).kSetup30)
                Case 60
                    KwaSetups(kwamok).kSetup31 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup31", KwaSetups(kwamok).kSetup31)
                Case 61
                    KwaSetups(kwamok).kSetup32 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup32", KwaSetups(kwamok).kSetup32)
                Case 67
                    KwaSetups(kwamok).kSetup26 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup26", KwaSetups(kwamok).kSetup26)
                Case 68
                    KwaSetups(kwamok).kSetup27 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup27", KwaSetups(kwamok).kSetup27)
                Case 69
                    KwaSetups(kwamok).kSetup24 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup24", KwaSetups(kwamok).kSetup24)
                Case 70
                    KwaSetups(kwamok).kSetup23 = strValue
                    XmlMake(doc, cnode, cnode1, attr, "kSetup23", KwaSetups(kwamok).kSetup23)
            End Select
            ' Recorded after the row, so that the next row's unit can be compared with it.
            prevKwamok = kwamok
        Next

        xmlString = doc.OuterXml
        doc = Nothing

        Return KwaSetups
    End Function
    ''' <summary>
    ''' Builds, as text, an element of the same shape that XmlMake creates: Name A and Value 1 give
    ''' &lt;A Name="A" Value="1" /&gt;.
    ''' </summary>
    Private Function XmlMakeSaup(Name As String, Value As String) As String
        Return "<" & Name & " Name=""" & Name & """ Value=""" & Value & """ />"
    End Function

    ''' <summary>
    ''' Reads the connection parameters from section 0002 of the SuClient.ini in AppPath and has the
    ''' class loaded from cspConnection.dll open a connection. Returns True only when the resulting
    ''' connection is Open. AppPath must end with a backslash. Keys 01, 02, 04, 05 and 106 are the
    ''' same INI entries that SetupRead copies into CurrentSetup.
    ''' </summary>
    Private Function dbLoad(ByVal AppPath As String, ByRef dbCon As MySqlConnection, Optional ByRef MsgNonDisplay As Boolean = False) As Boolean
        ' One 80-character buffer serves every key, so each value is capped at 79 characters, and
        ' each call replaces the buffer's content.
        Dim Buffer As New StringBuilder(80)
        Dim SuClient, DbSeq, ip, Port, ID, PWD, dbName, AESData As String
        SuClient = AppPath & "SuClient.ini"
        Dim AppName, KeyName, lpDefault As String
        AppName = "0002"
        KeyName = "01"
        ' A missing key yields this default, which the Trim calls below reduce to an empty string.
        lpDefault = " "
        GetPrivateProfileString(AppName, KeyName, lpDefault, Buffer, Buffer.Capacity, SuClient)
        dbName = Trim(GetStr(Buffer.ToString))

        KeyName = "02"
        GetPrivateProfileString(AppName, KeyName, lpDefault, Buffer, Buffer.Capacity, SuClient)
        ip = Trim(GetStr(Buffer.ToString))

        KeyName = "04"
        GetPrivateProfileString(AppName, KeyName, lpDefault, Buffer, Buffer.Capacity, SuClient)
        ID = Trim(GetStr(Buffer.ToString))

        KeyName = "05"
        GetPrivateProfileString(AppName, KeyName, lpDefault, Buffer, Buffer.Capacity, SuClient)
        PWD = Trim(GetStr(Buffer.ToString))

        KeyName = "106"
        GetPrivateProfileString(AppName, KeyName, lpDefault, Buffer, Buffer.Capacity, SuClient)
        Port = Trim(GetStr(Buffer.ToString))

        KeyName = "107"
        GetPrivateProfileString(AppName, KeyName, lpDefault, Buffer, Buffer.Capacity, SuClient)
        AESData = Trim(GetStr(Buffer.ToString))

        KeyName = "108"
        GetPrivateProfileString(AppName, KeyName, lpDefault, Buffer, Buffer.Capacity, SuClient)
        DbSeq = Trim(GetStr(Buffer.ToString))

        ' The user name is checked before the password, so a file missing both shows only the
        ' first message.
        If Trim(ID) = "" Then
            If Not MsgNonDisplay Then
                MsgBox("환경설정(클라이언트)을 확인하세요.", vbInformation, "예 시 회 사 (주)")
            End If
            Return False
        ElseIf Trim(PWD) = "" Then
            If Not MsgNonDisplay Then
                MsgBox("환경설정을 확인하세요.", vbInformation, "예 시 회 사 (주)")
            End If
            Return False
        End If
        ' BasePath must be set before DllReflection, which builds the DLL path from it. It is
        ' filled only while empty, so an earlier value wins.
        If BasePath = "" Then BasePath = AppPath
        ' oCon is an Object, so Connection and Con are bound by name at run time, and their
        ' signatures come from cspConnection.dll, not from this class.
        Dim oCon = DllReflection("cspConnection.dll", "clsConnection")
        oCon.Connection(PWD, ip, ID, "", "", 0, Port, "", "", AppPath)
        dbCon = oCon.Con
        oCon = Nothing
        ' The result depends only on the state of the connection handed back, so a connection that
        ' exists but is not Open counts as a failure.
        If Not dbCon Is Nothing AndAlso dbCon.State = ConnectionState.Open Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Loads BasePath\Dll_NM and returns a new instance of its first exported type whose short name
    ''' matches Cls_NM, ignoring case and namespace. Returns Nothing when the file is missing or no
    ''' type matches. Activator.CreateInstance needs the type to have a public parameterless
    ''' constructor.
    ''' </summary>
    Public Function DllReflection(Dll_NM As String, Cls_NM As String) As Object

        Dim fullpath As String = ""
        Dim cnt As Integer = 0

        fullpath = BasePath & "\" & Dll_NM
        If Not System.IO.File.Exists(fullpath) Then
            Return Nothing
        End If


        Dim asmb As System.Reflection.Assembly = System.Reflection.Assembly.LoadFile(fullpath)
        If asmb Is Nothing Then
            Return Nothing
        End If
        ' Only public types are searched.
        Dim ats As System.Type() = asmb.GetExportedTypes()
        Dim 선택클래스 As System.Type = Nothing


        ' The first match wins when several exported types share the name in different namespaces.
        For cnt = 0 To UBound(ats)
            If String.Compare(ats(cnt).Name, Cls_NM, True) = 0 Then
                선택클래스 = ats(cnt)
                Exit For
            End If
        Next cnt

        If 선택클래스 Is Nothing Then
            Return Nothing
        End If

        Return Activator.CreateInstance(선택클래스)        '멤버함수호출을 위해  class로

    End Function

    ''' <summary>
    ''' Copies Myung character by character, dropping NUL characters and turning every apostrophe
    ''' into a backtick. StrSize limits how many characters are read, and 0 means the whole string.
    ''' Because StrSize is ByRef, the caller's variable is then set to that length. Example: a'b
    ''' followed by a NUL gives a`b.
    ''' </summary>
    Public Function GetStr(Myung As String, Optional ByRef StrSize As Integer = 0) As String
        If StrSize = 0 Then
            StrSize = Len(Myung)
        End If
        Dim Myungkan() As String
        ' Index 0 is never used; the loop fills 1 to StrSize.
        ReDim Myungkan(StrSize)
        Dim I As Integer
        Dim Result As String
        Result = ""
        ' StrSize must not exceed the length of Myung: past the end, Mid returns an empty string
        ' and Asc raises an error. An empty Myung with StrSize 0 skips the loop and returns an
        ' empty string.
        For I = 1 To StrSize
            Myungkan(I) = Mid(Myung, I, 1)

            If Asc(Myungkan(I)) = 0 Then
                Myungkan(I) = ""
            ElseIf Myungkan(I) = "'" Then
                Myungkan(I) = "`"
            End If
            Result = Result & Myungkan(I)
        Next I
        Return Result
    End Function

    ''' <summary>
    ''' Runs sQuery on _Con and returns all rows in a new DataTable. The connection must already be
    ''' open for ChangeDatabase, and the switch to cs2002 stays in effect on the connection for
    ''' later commands.
    ''' </summary>
    Private Function DB_SELECT(sQuery As String, _Con As MySqlConnection) As DataTable
        Dim Mda As New MySqlDataAdapter
        Dim Mcmd As New MySqlCommand
        Dim Md As New DataTable

        _Con.ChangeDatabase("cs2002")
        Mcmd.Connection = _Con
        Mcmd.CommandText = sQuery
        Mda.SelectCommand = Mcmd


        ' Fill leaves an open connection open, so the caller's connection stays usable after the
        ' query.
        Mda.Fill(Md)
        Return Md
    End Function


    ''' <summary>
    ''' Appends to pNode one element named Name, carrying two attributes: Name, holding the same
    ''' text, and Value. Booleans and numbers passed by callers arrive converted to text, such as
    ''' True or 7. Name must be a valid XML name or CreateElement throws. Attribute values are
    ''' escaped by XmlDocument when written, so any text can be stored.
    ''' </summary>
    Private Sub XmlMake(ByRef Doc As XmlDocument, ByRef pNode As XmlNode, ByRef cNode As XmlNode, ByRef Attr As XmlAttribute, ByVal Name As String, ByVal Value As String)
        cNode = Doc.CreateElement(Name)
        Attr = Doc.CreateAttribute("Name")
        Attr.Value = Name
        cNode.Attributes.Append(Attr)
        Attr = Doc.CreateAttribute("Value")
        Attr.Value = Value
        cNode.Attributes.Append(Attr)
        ' The new node is also left in cNode, and the last attribute in Attr, for the caller.
        pNode.AppendChild(cNode)
    End Sub

    ''' <summary>
    ''' Reads the BasePath value from section eClick of an INI file into SuPath, and returns False
    ''' when that value is blank. By default the file is eSetup.ini next to the executable.
    ''' </summary>
    Private Function BasePathSeek(ByVal File As String) As Boolean

        BasePathSeek = True
        If File = "" Then File = Application.StartupPath & "\eSetup.ini"

        ' Creates an empty file when none exists, so that the read below has a file to open. Any
        ' error while creating it is ignored, and the read then returns an empty value.
        Try
            If System.IO.File.Exists(File) = False Then
                System.IO.File.Create(File).Close()
            End If
        Catch ex As Exception
        End Try

        ' No trailing backslash is added here, unlike the paths normalized in SetupRead.
        SuPath = Trim(IniFile_Read(File, "eClick", "BasePath"))
        If SuPath = "" Then BasePathSeek = False

    End Function

    ''' <summary>
    ''' Returns the value of iniCode in section iniSec, or an empty string when the key or file is
    ''' missing. The 255-character buffer caps the value at 254 characters.
    ''' </summary>
    Private Function IniFile_Read(ByVal iniFile As String,
    ByVal iniSec As String,
    ByVal iniCode As String) As String

        Dim Buffer As StringBuilder
        Buffer = New StringBuilder(255)
        GetPrivateProfileString(iniSec, iniCode, "", Buffer, Buffer.Capacity, iniFile)
        Return Buffer.ToString

    End Function
End Class
