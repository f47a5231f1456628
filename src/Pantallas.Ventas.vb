' Screens of the sales menu: each is the data-entry base form; its number, title and access come
' from the forms table by the class name.
Namespace Global.lannovia.d3EfSAL
    ''' <summary>
    ''' Declares no members of its own, so opening it shows only what the inherited d3E5Yc.frmABM
    ''' builds for it.
    ''' </summary>
    Public Class ComPrecosProd7
        Inherits d3E5Yc.frmABM
    End Class
    Public Class LibComUsers
        Inherits d3E5Yc.frmABM
    End Class
    Public Class Prs06111
        Inherits d3E5Yc.frmABM
    End Class
    Public Class Prs06191
        Inherits d3E5Yc.frmABM
    End Class
    Public Class cfm01131
        Inherits d3E5Yc.frmABM
    End Class
    Public Class fac1201
        Inherits d3E5Yc.frmABM
    End Class
    Public Class fat0410
        Inherits d3E5Yc.frmABM
    End Class
    Public Class fat0417
        Inherits d3E5Yc.frmABM
    End Class
    Public Class fat0421
        Inherits d3E5Yc.frmABM
    End Class
    Public Class fat0518
        Inherits d3E5Yc.frmABM
    End Class
    Public Class fat0716
        Inherits d3E5Yc.frmABM
    End Class
    Public Class fat0719
        Inherits d3E5Yc.frmABM
    End Class
    Public Class fat0721
        Inherits d3E5Yc.frmABM
    End Class
    ''' <summary>
    ''' Differs from fat0721 only by its name; both add nothing to the same base, so any difference
    ''' between the two screens lies outside these classes.
    ''' </summary>
    Public Class fat0721_C
        Inherits d3E5Yc.frmABM
    End Class
    Public Class fat0924
        Inherits d3E5Yc.frmABM
    End Class
    Public Class fatPedido
        Inherits d3E5Yc.frmABM
    End Class
    Public Class med03151
        Inherits d3E5Yc.frmABM
    End Class
    Public Class med7920c
        Inherits d3E5Yc.frmABM
    End Class
    Public Class pvt1418
        Inherits d3E5Yc.frmABM
    End Class
    Public Class vxYO
        Inherits d3E5Yc.frmABM
    End Class
    ''' <summary>
    ''' Like every class in this namespace, it inherits d3E5Yc.frmABM rather than the frmABM named
    ''' by the main menu's screens.
    ''' </summary>
    Public Class x5GA
        Inherits d3E5Yc.frmABM
    End Class
End Namespace
