Namespace Cylaza.Sysatro.CAS.Domain
    ' A template (EcnType, EccTemplateDesc) and one of its controls (the rest).
    Public Class DynamicTemplateDto
        Public Property EcnType As Integer
        Public Property EcnSlno As Integer
        Public Property EcnParentSlno As Integer
        Public Property EcnOrder As Integer
        Public Property EccDesc As String
        Public Property EccControlType As String
        Public Property EccControlData As String
        Public Property EccTemplateDesc As String
        Public Property EccUserCode As String
    End Class
End Namespace
