Imports System.IO

Module DLLFunctions

    Public DLLExist As Boolean = False
    Public sDLLErrMessage As String = ""
    Public sDLLNoofErrors As Integer = 0

    Public Function ExecDLL(ByVal m_dllname, ByVal m_strpass, ByVal m_type) As String
        sDLLErrMessage = ""
        sDLLNoofErrors = 0

        Dim m_dllexist As Boolean = False
        Dim m_retstr As String = ""
        Dim m_retobj As Object

        ' The flag starts True, so a blank DLL name skips the existence check and still takes the
        ' load path.
        m_dllexist = True
        sDLLName = m_dllname
        If Len(Trim(sDLLName)) > 0 Then
            m_dllexist = File.Exists(sComponentPath + "\" + sDLLName + ".dll")
        End If


        If m_dllexist = True Then
            Dim dllpath As String = sComponentPath + "\" + sDLLName + ".dll"
            Dim reldate As Date = File.GetLastWriteTime(dllpath)
            ' Appends the file's last-write time as a twelve-digit yyyyMMddHHmm RELDTTM element,
            ' which Para2Var reads into sRelDTTM.
            m_strpass = m_strpass & "<RELDTTM>" & Format(reldate, "yyyyMMddHHmm") & "</RELDTTM>"
            Dim dllbytes As Byte() = File.ReadAllBytes(dllpath)
            Dim dllassembly As System.Reflection.Assembly = System.Reflection.Assembly.Load(dllbytes)
            ' E.g. component sales resolves to SALES.MainClass; when that type is absent GetType
            ' returns Nothing and CreateInstance throws.
            Dim maintype As Type = dllassembly.GetType(UCase(sDLLName) + ".MainClass")
            Dim mainobj As Object = Activator.CreateInstance(maintype)
            ' Only the exact text OBJECT returns callobject's string; any other type shows
            ' callform's form modelessly and the function returns empty.
            If m_type = "OBJECT" Then
                m_retstr = mainobj.callobject(m_strpass)
            Else
                m_retobj = mainobj.callform(m_strpass)
                m_retobj.ShowInTaskbar = True
                m_retobj.Show()
                mainobj = Nothing
                m_retobj = Nothing
            End If
        End If

        Return m_retstr

    End Function

End Module
