''' <summary>
''' Which planes of a light source an analysis shows: S_360 the 0°, 90°, 180° and 270° planes,
''' S_C180 the 0° and 90° planes, S_Ax0 the 0° plane alone. The names are those the options
''' dialogs list.
''' </summary>
Public Class enumSymmetryType
    Public Enum Type
        S_360
        S_C180
        S_Ax0
    End Enum

    Public Shared Function GetNames() As String()
        Return [Enum].GetNames(GetType(Type))
    End Function
    Public Shared Function GetName_String(ByVal tType As Type) As String
        Return [Enum].GetName(GetType(Type), tType)
    End Function
    Public Shared Function GetSymmetryType(ByVal tItem As Object) As Type
        Return CType([Enum].Parse(GetType(Type), CStr(tItem)), Type)
    End Function
End Class
