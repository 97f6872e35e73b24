''' <summary>
''' Names the input file kinds a control lists in vSupportInputType; the start checks that list for
''' PhotometricWeb_C0.
''' </summary>
Public Class enumInputFileType
    Public Enum Type
        TracePro_Month
        TracePro_999
        TracePro_NoSymmetry
        PhotometricWeb_C0
        PhotometricWeb_C90
        PhotometricWeb_Cn90
        MeasuredPoint10x10
        MeasuredPoint2SD
        MeasuredPoint10
        MeasuredPoint45
        OSRAM
        TracePro_summary
    End Enum
End Class
