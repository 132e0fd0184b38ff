' Resolves system variables in a value that contains '@', or lists them or lets the user pick one,
' through a single shared system-variable object that is created on first use.
Option Strict Off
Option Explicit On

Module modParameter

    Public Function SubstituteSysVars(Optional ByVal Data As Object = "", Optional ByVal GetList As Boolean = False, Optional ByVal UserSelect As Boolean = False, Optional ByVal GetListString As Boolean = False, Optional ByVal ContainerVarList As Object = Nothing, Optional ByVal ForceCacheVarValue As Object = Nothing) As Object
        ' Any '@' in Data, or any of the three flags, goes through the system-variable object;
        ' otherwise Data comes back unchanged, so "ABC" returns "ABC".
        If InStr(Data, "@") > 0 Or GetList Or UserSelect Or GetListString Then
            ' GSysVars is created once and then reused; if TryGetObject gives Nothing, the
            ' function returns Nothing.
            If GSysVars Is Nothing Then GSysVars = TryGetObject("PLPLUGD.CSystemVariable", False)
            If GSysVars IsNot Nothing Then
                GSysVars.SysVarINIFile = GAPP.ININame
                If ContainerVarList IsNot Nothing Then GSysVars.ContainerVars = ContainerVarList
                If ForceCacheVarValue IsNot Nothing Then GSysVars.CacheSysVar(Data, ForceCacheVarValue)
                ' The flags are checked in the order GetList, GetListString, UserSelect, so
                ' GetList wins when several are set.
                If GetList Then
                    SubstituteSysVars = GSysVars.List(False)
                ElseIf GetListString Then
                    SubstituteSysVars = GSysVars.List(True)
                ElseIf UserSelect Then
                    SubstituteSysVars = GSysVars.UserSelect
                Else
                    SubstituteSysVars = GSysVars.Value(Data)
                End If
            End If
        Else
            SubstituteSysVars = Data
        End If
    End Function

End Module
