' Stands in for MetroFramework (MetroModernUI): the namespaces 003 imports without using a member;
' each holds the one type that names it, empty.
Namespace MetroFramework.Forms
    Public Class MetroForm
        Inherits System.Windows.Forms.Form
    End Class
End Namespace

Namespace MetroFramework.Components
    Public Class MetroStyleManager
        Inherits System.ComponentModel.Component
    End Class
End Namespace

Namespace MetroFramework.Drawing
    Public NotInheritable Class MetroPaint
    End Class
End Namespace
