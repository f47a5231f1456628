' Screens of the main menu: each is the data-entry base form; its number, title and access come
' from the forms table by the class name.
Public Class AUTGESTORES
    Inherits frmABM
End Class
''' <summary>
''' Adds no members, so its fields, labels and buttons are only those that the inherited
''' ArmaFormulario builds from layout rows.
''' </summary>
Public Class PFGEN3
    Inherits frmABM
End Class
Public Class Pclass7
    Inherits frmABM
End Class
Public Class UsOp
    Inherits frmABM
End Class
Public Class VGGVSTATE
    Inherits frmABM
End Class
Public Class XSL9
    Inherits frmABM
End Class
Public Class amhAG
    Inherits frmABM
End Class
Public Class bAMBIT
    Inherits frmABM
End Class
Public Class baux9
    Inherits frmABM
End Class
Public Class bolasGrupo
    Inherits frmABM
End Class
Public Class ccoleg
    Inherits frmABM
End Class
Public Class estmeg
    Inherits frmABM
End Class
''' <summary>
''' Despite its name, it is a plain data-entry screen like the others here and defines no selection
''' logic of its own.
''' </summary>
Public Class frmSeleccion
    Inherits frmABM
End Class
''' <summary>
''' Declares nothing that sets EmpresaUNI or EmpresaDET; whatever it does comes entirely from
''' frmABM.
''' </summary>
Public Class frmSeleccionEmpresa
    Inherits frmABM
End Class
Public Class hisusACCTRA
    Inherits frmABM
End Class
Public Class lempre
    Inherits frmABM
End Class
Public Class lemprnavega
    Inherits frmABM
End Class
Public Class lnavega
    Inherits frmABM
End Class
Public Class ltagen2
    Inherits frmABM
End Class
Public Class ltagen3
    Inherits frmABM
End Class
Public Class ltagen5
    Inherits frmABM
End Class
Public Class ltagen6
    Inherits frmABM
End Class
Public Class ltagen7
    Inherits frmABM
End Class
Public Class ltiaiempr
    Inherits frmABM
End Class
Public Class ltpag
    Inherits frmABM
End Class
''' <summary>
''' Inherits frmABM directly with no overrides, so ArmaFormulario's layout levels, page placement
''' and grid query apply unchanged.
''' </summary>
Public Class pgate
    Inherits frmABM
End Class
Public Class pollys
    Inherits frmABM
End Class
Public Class pruef
    Inherits frmABM
End Class
Public Class pysclass
    Inherits frmABM
End Class
Public Class pysclassdiciones3
    Inherits frmABM
End Class
Public Class qV49G8T2
    Inherits frmABM
End Class
Public Class strgSg1
    Inherits frmABM
End Class
Public Class tAux4
    Inherits frmABM
End Class
Public Class tAux5
    Inherits frmABM
End Class
Public Class tAux6
    Inherits frmABM
End Class
Public Class tAux7
    Inherits frmABM
End Class
Public Class tAux8
    Inherits frmABM
End Class
Public Class tagen1
    Inherits frmABM
End Class
Public Class tagen4
    Inherits frmABM
End Class
Public Class talonario
    Inherits frmABM
End Class
''' <summary>
''' The three ST screens, like the rest, differ from one another only by class name.
''' </summary>
Public Class STClientes
    Inherits frmABM
End Class
Public Class STProductos
    Inherits frmABM
End Class
''' <summary>
''' A new screen for this menu follows the same pattern: an empty class that inherits frmABM.
''' </summary>
Public Class STBienes
    Inherits frmABM
End Class
