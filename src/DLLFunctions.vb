Imports System.IO

Module DLLFunctions

    Public DLLExist As Boolean = False
    Public sDLLErrMessage As String = ""
    Public sDLLNoofErrors As Integer = 0

    Public Function ExecDLL(ByVal m_dllname, ByVal m_strpass, ByVal m_type) As String
        sDLLErrMessage = ""
        sDLLNoofErrors = 0

        Dim m_nextform As Boolean = False
        Dim m_chkform As Boolean = False  '  check whether form exists in the dll
        Dim m_retstr As String = ""
        Dim m_retobj As Object
        Dim m_errstr As String = ""

        m_chkform = True
        sDLLName = m_dllname
        If Len(Trim(sDLLName)) > 0 Then
            Dim p_dllexist As Boolean = File.Exists(sComponentPath + "\" + sDLLName + ".dll")
            If p_dllexist = True Then
                m_chkform = True
            Else
                m_chkform = False
            End If
        End If


        If m_chkform = True Then
            Dim dllpath As String = sComponentPath + "\" + sDLLName + ".dll"
            Dim revstr As Date = File.GetLastWriteTime(sComponentPath + "\" + sDLLName + ".dll")
            m_strpass = m_strpass & "<RELDTTM>" & Format(revstr, "yyyyMMddHHmm") & "</RELDTTM>"
            Dim s As Byte() = File.ReadAllBytes(dllpath)
            Dim a As System.Reflection.Assembly = System.Reflection.Assembly.Load(s)
            Dim t As Type = a.GetType(UCase(sDLLName) + ".MainClass")
            Dim o As Object = Activator.CreateInstance(t)
            If m_type = "OBJECT" Then
                m_retstr = ""
                m_retstr = o.callobject(m_strpass)
            Else
                m_retobj = o.callform(m_strpass)
                m_retobj.ShowInTaskbar = True
                m_retobj.Show()
                o = Nothing
                m_retobj = Nothing
            End If
        End If

        Return m_retstr

    End Function

End Module
