Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Security.Cryptography

Module DLLModule

    ''' <summary>
    ''' dsnCompType picks the provider in getdata (MYSQL, SQL, otherwise OleDb) and dsnCompStr is
    ''' its connection string; Para2Var fills both, and every Init query uses them.
    ''' </summary>
    Public dsnCompType, dsnCompStr, sRelDTTM As String
    Public sAccess, sLinkDoc As String
    Public sInfno As String = ""
    Public sisDemo, sisValidity As Boolean
    Public sValidDate As Date
    Public sisROChanged As Boolean = False

    ' appid module
    Public sMenuid, sMenudesc, sModuleId, sFormname, sFormpara, sMenuTag As String
    ' appid module
    ' components module
    Public sLoginOk As Boolean = False
    Public sisCallObj As Boolean = False
    ''' <summary>
    ''' Set by ExecDLL to the component name it is asked to load.
    ''' </summary>
    Public sDLLName As String
    ' components module

    ' company module
    Public sCompSetup As Integer
    Public sCompCode, sCompId, sCompName, sCompaddr, sCompcity As String
    Public sCompntnno, sCompgstno, sCompemailid As String
    Public sComptelno, sCompfaxno, sCompContPerson, sCompUrl As String
    Public sCompCountry As String
    Public sCompLocked As Integer
    Public sCompLogo, sCompBg As String
    ' company module

    ' branches module
    Public sBranId, sAddress, sCity, sNtnno As String
    Public sGstno, sEmailid, sTelno, sFaxno, sContPerson As String
    Public sCountry As String
    Public sBranSetup As Integer
    Public sBranCode, sBranDesc As String
    Public sTranCurr, sBaseCurr As String
    Public sDefaExrate As Double
    Public sMobileNo As String
    Public sPrntLogo, sDispBg As Integer
    ' branches module

    ' users module
    Public sUserId, sUserpwd, sUserName, sUserTag, sUserType, sDefaultModule As String
    Public sSuperUserid, sSuperUserpwd As String
    Public sModSales, sModAccounts, sModFinancials, sModInventory, sModAdmin As Integer
    Public sEditInvRO, sEditPubRO As Integer
    Public sGLPosting As Integer
    Public sActReminder, sBranCons As Double
    Public sUserSetup, sEditPeriod, sEditVochdate As Integer
    ' users module

    Public sUserstup As Integer
    Public sUserDesg, sUserDept, sUserDeptDesc As String

    ' year module
    Public sYearId As String
    Public sYearFrom, sYearTo As Date
    Public sYearTag As String
    Public sYearToExist, sYearAudit, sYearPosted, sYearLocked As Integer
    Public sYearSetup, sYearStup, sYearPerdExists As Integer
    ' year module


    ' setup module
    Public sCashCode, sBankCode, sPetyCash As String
    Public sServChgs, sServIncm As String
    Public sOpenDate, sLastRelDate As Date
    Public sAgePerd1, sAgePerd2, sAgePerd3, sAgePerd4 As Integer
    Public sPnlCode As String
    ' setup module

    ' adinvsetup module 
    Public sCommPct As Double
    Public sCommCode As String
    Public sStaxPct, sStaxAmnt As Double
    Public sMediaManager, sCustCtrl, sIncmCode As String
    Public sNewspCtrl, sVendCtrl, sMediaCost As String
    Public siTaxPct As Double
    Public siTaxcode As String
    Public sAdlecode As String
    ' adinvsetup module

    ' Printing Module
    Public sPrntHeadA, sPrntHeadB As Integer
    ' Printing Module

    ' common module
    Public sFindInvno, sPcshCode As String
    Public sEnaPnlExc As String
    Public sVextDays, sVisaDays As Double
    Public sTicktIncm As String
    Public sFundCode As String
    Public sIsFundActive As Integer
    Public sFundRate As Double
    Public sPrntSign As Integer
    ' common module

    Public sPostDate As String
    Public sAcctPwd As String

    Public sProjectId, sProjectName, sProjVersion, sRepoName, sRepoPara, sRepoTitle As String
    Public sVochType, sVochDesc As String
    Public slastupDt As Date
    Public sErrMessage As String
    Public sCommParameters As String
    Public sTodayDate As Date
    Public mdatefm, mdateto, mcalcdate As Date

    Public sLoginDate As Date

    Public sSystChck As String

    Public mlinkvochno As String

    Public sDtFormat, sDtFormatMMM, sDtFmtSaveTm As String
    Public sDtFmtSave, sTimeFmt As String
    Public sDtMask, sDtEmpty, sDtBlank, sDtString, sDtQuery As String
    Public sAuthPwd As Boolean
    Public sIsErrors As Double
    Public sErrMsg As String
    Public sStartupPath As String
    Public mstrPass As String
    ''' <summary>
    ''' Filled by InitSetup with all adbranches rows sorted by description; snoofbranches holds its
    ''' row count.
    ''' </summary>
    Public dtbranches As DataTable
    Public snoofbranches As Integer = 0
    Public sbranlist As String = ""
    Public sDTDefaultFMT, sdtqueryiso As String

    ' Find Module Declarations
    Public sPickDate As String
    Public sFindAutoRefr As Boolean = True
    Public stopfindnumbers As Integer = 100

    Public sSmtpAddress, semailfrom, spassword, scompnameprint As String


    Public sReportLimitDays As Integer
    Public sFindVochType, sFindVochNo As String
    ''' <summary>
    ''' Folder ExecDLL searches for component DLLs; InitStup sets it from adsetup or falls back to
    ''' the startup folder's components subfolder.
    ''' </summary>
    Public sComponentPath As String
    Public sSperCode As String
    Public sSalesPers As Integer
    Private mQuery As String = ""
    Private mErr As String = ""
    ' key text of the host's password encryption (TripleDES under its MD5 hash)
    Private Const sCryptKey As String = "OECUSTSMRY"

    ''' <summary>
    ''' Both lists come straight from getdata, so a failed query yields an empty table with the
    ''' message in sErrMessage.
    ''' </summary>
    Public Function GetCategories() As DataTable
        Return getdata(dsnCompType, dsnCompStr, "select * from icitemcate order by catedesc")
    End Function
    Public Function GetBrands() As DataTable
        Return getdata(dsnCompType, dsnCompStr, "select * from icitembrands order by branddesc")
    End Function
    ''' <summary>
    ''' Expects Para2Var to have run first, since the connection type, connection string, company
    ''' code and user id it reads are set only there.
    ''' </summary>
    Public Sub InitSetup()
        ' Builds a per-machine tag by stripping spaces, hyphens, dots and commas from the computer
        ' name, e.g. ACC-PC 01 becomes tmprepACCPC01.
        sUserTag = "tmprep" + My.Computer.Name
        sUserTag = Replace(sUserTag, " ", "")
        sUserTag = Replace(sUserTag, "-", "")
        sUserTag = Replace(sUserTag, ".", "")
        sUserTag = Replace(sUserTag, ",", "")
        sUserTag = Trim(sUserTag)
        sDtFormat = "dd/MM/yyyy"
        sDtFormatMMM = "dd/MMM/yyyy"
        sDtFmtSaveTm = "yyyy/MM/dd HH:mm"
        sTimeFmt = "hh:mm"
        sDtFmtSave = "yyyy/MM/dd"
        sDtMask = "##/##/####"
        sDtEmpty = "__/__/____"
        sDtBlank = "  /  /    "
        sDtQuery = "yyyy/MM/dd"
        sDtString = "YYYYMMDD"
        sDTDefaultFMT = "dd/MMM/yyyy"
        sdtqueryiso = "yyyyMMdd"
        sSuperUserid = My.Settings.SuperUserid
        sSuperUserpwd = My.Settings.SuperUserpwd
        mdatefm = Now
        mdateto = Now
        mcalcdate = Now
        sTodayDate = Now
        ' CurrentDirectory is the process working directory, which can differ from the
        ' executable's folder; the parameters subfolder is created under it when missing.
        sStartupPath = Trim(My.Computer.FileSystem.CurrentDirectory)
        If Not (My.Computer.FileSystem.DirectoryExists(sStartupPath + "\parameters")) Then
            My.Computer.FileSystem.CreateDirectory(sStartupPath + "\parameters")
        End If
        ' Company comes first so scompnameprint can copy sCompName; InitStup runs last because its
        ' fallback component path uses sStartupPath set above.
        InitComp()
        dtbranches = getdata(dsnCompType, dsnCompStr, "select * from adbranches order by brandesc")
        ' A failed branch query leaves an empty table here, so the count is zero rather than an
        ' error.
        snoofbranches = dtbranches.Rows.Count
        scompnameprint = sCompName
        InitUser()
        InitStup()
    End Sub
    ''' <summary>
    ''' Clears the user fields, then refills them from the adusers row matching sUserId; with no row
    ''' they stay blank.
    ''' </summary>
    Public Sub InitUser()
        sUserpwd = ""
        sUserName = ""
        sUserType = ""
        sDefaultModule = ""
        sActReminder = 0
        sBranCons = 0
        sEditPeriod = 0
        sEditVochdate = 0
        ' Doubling single quotes keeps an id such as ab'c inside the SQL literal as ab''c.
        Dim p_dt As DataTable = getdata(dsnCompType, dsnCompStr, "Select * from adusers where userid='" + Replace(sUserId, "'", "''") + "' ")
        If p_dt.Rows.Count > 0 Then
            sUserSetup = 1
            ' A DBNull password or name becomes empty text, and this replaces the value Para2Var
            ' decrypted from the PASSWORD tag.
            sUserpwd = CStr(IIf(IsDBNull(p_dt.Rows(0)("userpwd")) = True, "", p_dt.Rows(0)("userpwd")))
            sUserName = CStr(IIf(IsDBNull(p_dt.Rows(0)("username")) = True, "", p_dt.Rows(0)("username")))
            If (sUserType <> "S") Then
                ' A null user type defaults to O.
                sUserType = CStr(IIf(IsDBNull(p_dt.Rows(0)("usertype")) = True, "O", p_dt.Rows(0)("usertype")))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets the company fields and reloads them from adcompany by sCompCode, using the first
    ''' matching row only.
    ''' </summary>
    Public Sub InitComp()
        sCompId = ""
        sCompName = ""
        sCompSetup = 0
        sCompaddr = ""
        sCompntnno = ""
        sCompgstno = ""
        sCompemailid = ""
        sComptelno = ""
        sCompfaxno = ""
        sCompcity = ""
        mQuery = "Select * from adcompany where compcode='" + Replace(sCompCode, "'", "''") + "' "
        Dim dtComp As DataTable = getdata(dsnCompType, dsnCompStr, mQuery)
        If dtComp.Rows.Count > 0 Then
            sCompSetup = 1
            sCompId = CStr(IIf(IsDBNull(dtComp.Rows(0)("compid")) = True, "", dtComp.Rows(0)("compid")))
            ' sCompCode is overwritten with the stored code, and the name is trimmed of padding.
            sCompCode = CStr(IIf(IsDBNull(dtComp.Rows(0)("compcode")) = True, "", dtComp.Rows(0)("compcode")))
            sCompName = Trim(CStr(IIf(IsDBNull(dtComp.Rows(0)("compname")) = True, "", dtComp.Rows(0)("compname"))))
        End If
    End Sub
    ''' <summary>
    ''' Reloads branch fields by sBranCode; InitSetup does not call it.
    ''' </summary>
    Public Sub InitBranch()
        sBranId = ""
        sBranDesc = ""
        sAddress = ""
        sCity = ""
        sNtnno = ""
        sGstno = ""
        sEmailid = ""
        sTelno = ""
        sFaxno = ""
        sCountry = ""
        sBranSetup = 0
        mQuery = "Select * from adbranches where brancode='" + Replace(sBranCode, "'", "''") + "' "
        Dim dtBranch As DataTable = getdata(dsnCompType, dsnCompStr, mQuery)
        If dtBranch.Rows.Count > 0 Then
            sBranSetup = 1
            ' On a match sBranSetup becomes 1 and only the code and description are taken from the
            ' row; the other branch fields stay blank.
            sBranCode = Trim(CStr(IIf(IsDBNull(dtBranch.Rows(0)("BranCode")) = True, "", dtBranch.Rows(0)("BranCode"))))
            sBranDesc = Trim(CStr(IIf(IsDBNull(dtBranch.Rows(0)("brandesc")) = True, "", dtBranch.Rows(0)("brandesc"))))
        End If
    End Sub

    ''' <summary>
    ''' Resets setup, posting-period and printing values to defaults; of the adsetup table only the
    ''' componentpath column of the first row is read.
    ''' </summary>
    Public Sub InitStup()
        sCashCode = ""
        sBankCode = ""
        sPetyCash = ""
        sServChgs = ""
        sServIncm = ""
        sOpenDate = Now
        sAgePerd1 = 0
        sAgePerd2 = 0
        sAgePerd3 = 0
        sAgePerd4 = 0
        sEditPeriod = 0
        sEditVochdate = 0
        sIncmCode = ""
        sVendCtrl = ""
        sCustCtrl = ""
        sNewspCtrl = ""
        sCommPct = 0
        sCommCode = ""
        sPnlCode = ""
        slastupDt = Now

        'setups module
        sCashCode = ""
        sBankCode = ""
        sPetyCash = ""
        sServChgs = ""
        sServIncm = ""
        sAgePerd1 = 0
        sAgePerd2 = 0
        sAgePerd3 = 0
        sAgePerd4 = 0

        'printing
        sPrntLogo = 0
        sDispBg = 0
        sMediaCost = ""
        mQuery = "Select * from adsetup "
        Dim dtStup As DataTable = getdata(dsnCompType, dsnCompStr, mQuery)
        ' sComponentPath is not cleared beforehand, so a missing row or null column keeps its
        ' previous value.
        If dtStup.Rows.Count > 0 Then
            If IsDBNull(dtStup.Rows(0)("componentpath")) Then
            Else
                sComponentPath = Trim(CStr(dtStup.Rows(0)("componentpath")))
            End If
        End If
        ' A blank result falls back to the startup folder, e.g. C:\App gives C:\App\components.
        If Len(Trim(sComponentPath)) <= 0 Then
            sComponentPath = sStartupPath + "\components"
        End If
    End Sub

    Public Sub InitPosting()
        sPostDate = ""
    End Sub

    ''' <summary>
    ''' Parses a tag string such as &lt;CTYPE&gt;SQL&lt;/CTYPE&gt;&lt;CSTR&gt;...&lt;/CSTR&gt; into
    ''' the session globals; each is blanked first and a missing tag leaves it empty, so sAccess
    ''' ends as empty text rather than 11111 when ACCESS is absent.
    ''' </summary>
    Public Sub Para2Var(ByVal s_formtag)
        dsnCompType = ""
        dsnCompStr = ""
        sCompCode = ""
        sBranCode = ""
        sUserId = ""
        sMenudesc = ""
        sFormname = ""
        sFormpara = ""
        sYearId = ""
        sAccess = "11111"
        sLinkDoc = ""
        sUserpwd = ""
        sRelDTTM = ""
        dsnCompType = GetElement(CStr(s_formtag), "<CTYPE>", "</CTYPE>")
        dsnCompStr = GetElement(CStr(s_formtag), "<CSTR>", "</CSTR>")
        sCompCode = GetElement(CStr(s_formtag), "<CID>", "</CID>")
        sBranCode = GetElement(CStr(s_formtag), "<BID>", "</BID>")
        sUserId = GetElement(CStr(s_formtag), "<UID>", "</UID>")
        sMenudesc = GetElement(CStr(s_formtag), "<MDES>", "</MDES>")
        sFormname = GetElement(CStr(s_formtag), "<FNAM>", "</FNAM>")
        sFormpara = GetElement(CStr(s_formtag), "<FPAR>", "</FPAR>")
        sYearId = GetElement(CStr(s_formtag), "<YID>", "</YID>")
        sAccess = GetElement(CStr(s_formtag), "<ACCESS>", "</ACCESS>")
        sLinkDoc = GetElement(CStr(s_formtag), "<LINKDOC>", "</LINKDOC>")
        sUserpwd = GetElement(CStr(s_formtag), "<PASSWORD>", "</PASSWORD>")
        ' The PASSWORD element is Base64 ciphertext; an empty element stays empty, and malformed
        ' text makes DecText throw.
        sUserpwd = DecText(sUserpwd)
        ' This is the element ExecDLL appends with the DLL file's write time.
        sRelDTTM = GetElement(CStr(s_formtag), "<RELDTTM>", "</RELDTTM>")
        sYearTag = ""
        sYearTag = GetElement(CStr(s_formtag), "<YTAG>", "</YTAG>")
    End Sub

    ''' <summary>
    ''' Returns the text between the first start tag and the next end tag after it, or empty if
    ''' either is missing; e.g. for &lt;UID&gt;ab&lt;/UID&gt;, InStr finds 1, p_start becomes 6, the
    ''' end tag is at 8, and Mid takes 2 characters, ab.
    ''' </summary>
    Public Function GetElement(ByVal s_text As String, ByVal s_starttag As String, ByVal s_endtag As String) As String
        Dim p_start As Integer = InStr(s_text, s_starttag)
        If p_start = 0 Then Return ""
        p_start = p_start + Len(s_starttag)
        Dim p_end As Integer = InStr(p_start, s_text, s_endtag)
        If p_end = 0 Then Return ""
        Return Mid(s_text, p_start, p_end - p_start)
    End Function

    Public Function DecText(ByVal s_text As String) As String
        If Len(s_text) = 0 Then Return ""
        Using p_des As New TripleDESCryptoServiceProvider, p_md5 As New MD5CryptoServiceProvider
            ' MD5 of the key text gives a 16-byte key, so TripleDES runs in its two-key form; ECB
            ' needs no IV, and TransformFinalBlock strips the PKCS7 padding.
            p_des.Key = p_md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(sCryptKey))
            p_des.Mode = CipherMode.ECB
            p_des.Padding = PaddingMode.PKCS7
            ' Invalid Base64 raises FormatException and a wrong key or padding raises
            ' CryptographicException; neither is caught here.
            Dim p_bytes As Byte() = Convert.FromBase64String(s_text)
            Return System.Text.Encoding.UTF8.GetString(p_des.CreateDecryptor().TransformFinalBlock(p_bytes, 0, p_bytes.Length))
        End Using
    End Function

    ' Returns the rows of s_query; the optional values are bound in order as @p0, @p1, ...
    ' A failed query gives an empty table, with the error in sErrMessage.
    Public Function getdata(ByVal s_type As String, ByVal s_connstr As String, ByVal s_query As String, ByVal ParamArray s_values() As Object) As DataTable
        Dim p_dt As New DataTable
        Dim p_da As System.Data.Common.DbDataAdapter
        ' The type is compared upper-cased, so mysql and MySQL both pick the MySQL adapter; any
        ' unrecognised value, including empty, uses OleDb.
        Select Case UCase(s_type)
            Case "MYSQL"
                p_da = New MySqlDataAdapter(s_query, New MySqlConnection(s_connstr))
            Case "SQL"
                p_da = New SqlDataAdapter(s_query, New SqlConnection(s_connstr))
            Case Else
                p_da = New OleDbDataAdapter(s_query, New OleDbConnection(s_connstr))
        End Select
        ' With no extra arguments the ParamArray is an empty array and the loop does nothing.
        For i As Integer = 0 To s_values.Length - 1
            Dim p_para As System.Data.Common.DbParameter = p_da.SelectCommand.CreateParameter()
            p_para.ParameterName = "@p" & i
            p_para.Value = s_values(i)
            p_da.SelectCommand.Parameters.Add(p_para)
        Next
        ' Cleared per call, so after a chain of queries such as InitSetup's it holds only the last
        ' query's error.
        sErrMessage = ""
        Try
            ' Fill opens the closed connection itself and closes it again, whether it succeeds or
            ' fails.
            p_da.Fill(p_dt)
        Catch ex As Exception
            sErrMessage = ex.Message
        End Try
        ' Runs after success as well as after a caught failure, releasing the connection created
        ' for this adapter.
        p_da.SelectCommand.Connection.Dispose()
        Return p_dt
    End Function

End Module
