' Screens of the main menu: each is the data-entry base form; its number, title and access come
' from the forms table by the class name.
Public Class AUTGESTORES
    Inherits Yd1p3K2
End Class
Public Class PFGEN3
    Inherits Yd1p3K2
End Class
Public Class Pclass7
    Inherits Yd1p3K2
End Class
Public Class UsOp
    Inherits Yd1p3K2
End Class
Public Class VGGVSTATE
    Inherits Yd1p3K2
End Class
Public Class XSL9
    Inherits Yd1p3K2
End Class
Public Class amhAG
    Inherits Yd1p3K2
End Class
Public Class bAMBIT
    Inherits Yd1p3K2
End Class
Public Class baux9
    Inherits Yd1p3K2
End Class
Public Class bolasGrupo
    Inherits Yd1p3K2
End Class
Public Class ccoleg
    Inherits Yd1p3K2
End Class
Public Class estmeg
    Inherits Yd1p3K2
End Class
Public Class frmSeleccion
    Inherits Yd1p3K2
End Class
Public Class frmSeleccionEmpresa
    Inherits Yd1p3K2
End Class
Public Class hisusACCTRA
    Inherits Yd1p3K2
End Class
Public Class lempre
    Inherits Yd1p3K2
End Class
Public Class lemprnavega
    Inherits Yd1p3K2
End Class
Public Class lnavega
    Inherits Yd1p3K2
End Class
Public Class ltagen2
    Inherits Yd1p3K2
End Class
Public Class ltagen3
    Inherits Yd1p3K2
End Class
Public Class ltagen5
    Inherits Yd1p3K2
End Class
Public Class ltagen6
    Inherits Yd1p3K2
End Class
Public Class ltagen7
    Inherits Yd1p3K2
End Class
Public Class ltiaiempr
    Inherits Yd1p3K2
End Class
Public Class ltpag
    Inherits Yd1p3K2
End Class
Public Class pgate
    Inherits Yd1p3K2
End Class
Public Class pollys
    Inherits Yd1p3K2
End Class
Public Class pruef
    Inherits Yd1p3K2
End Class
Public Class pysclass
    Inherits Yd1p3K2
End Class
Public Class pysclassdiciones3
    Inherits Yd1p3K2
End Class
Public Class qV49G8T2
    Inherits Yd1p3K2
End Class
Public Class strgSg1
    Inherits Yd1p3K2
End Class
Public Class tAux4
    Inherits Yd1p3K2
End Class
Public Class tAux5
    Inherits Yd1p3K2
End Class
Public Class tAux6
    Inherits Yd1p3K2
End Class
Public Class tAux7
    Inherits Yd1p3K2
End Class
Public Class tAux8
    Inherits Yd1p3K2
End Class
Public Class tagen1
    Inherits Yd1p3K2
End Class
Public Class tagen4
    Inherits Yd1p3K2
End Class
Public Class talonario
    Inherits Yd1p3K2
End Class
Public Class STClientes
    Inherits Yd1p3K2
End Class
Public Class STProductos
    Inherits Yd1p3K2
End Class
Public Class STBienes
    Inherits Yd1p3K2
End Class
