Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' Settings of the patient-feedback module. The page creates one and calls nothing on it yet.
    ''' </summary>
    Public Class SettingsBLL
    End Class
End Namespace
