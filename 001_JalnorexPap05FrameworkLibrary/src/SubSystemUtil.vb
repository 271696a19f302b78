''' <summary>
''' サブシステムに関する規則。
''' </summary>
Public Class SubSystemUtil

    ''' <summary>
    ''' 顧問先データの有無を調べる基本テーブル名。Hcs/Hts/Nen/Szk は M_&lt;ID&gt;BasicInfo&lt;ver&gt;、Kkt は M_KktBase&lt;ver&gt;、
    ''' Koj は T_KojBase&lt;ver&gt;、Shz は T_ShzBase2005、それ以外は M_&lt;ID&gt;BasicInfo です。
    ''' </summary>
    Public Shared Function GetBasicTableName(ByVal subSystemID As String, ByVal dataVersion As Integer) As String
        Select Case subSystemID
            Case "Hcs", "Hts", "Nen", "Szk"
                ' Example: ("Nen", 5) gives "M_NenBasicInfo5".
                Return "M_" & subSystemID & "BasicInfo" & dataVersion.ToString()
            Case "Kkt"
                Return "M_" & subSystemID & "Base" & dataVersion.ToString()
            Case "Koj"
                Return "T_" & subSystemID & "Base" & dataVersion.ToString()
            Case "Shz"
                ' dataVersion is ignored for Shz, whose suffix is fixed.
                Return "T_" & subSystemID & "Base2005"
            Case Else
                ' Any other ID gets no version suffix; Nothing matches no case and gives
                ' "M_BasicInfo".
                Return "M_" & subSystemID & "BasicInfo"
        End Select
    End Function

End Class
