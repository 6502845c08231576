' Stand-in for the CBox host's tool module CBoxToolsCAD, its constants and its property-grid
' editors. Written from the project's calls; the editors are types only.
Imports System.Drawing.Design
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace CBox_BASEGlobalTools

    Public Module CBoxToolsCAD

        Public NotInheritable Class CBoxConstants
            ''' <summary>The name of the Civil group, indexed by CBoxBase.LanguageCodeAsInt.</summary>
            Public Shared ReadOnly CBoxGroupName_CIVIL As New List(Of String) From {"Civil 3D", "Civil 3D"}
            ''' <summary>Characters that a name of a layer, surface or group may not hold.</summary>
            Public Shared ReadOnly DisallowedCharForNAMES As Char() = "<>/\"":;?*|,=`".ToCharArray
        End Class

        Public NotInheritable Class CBoxTypeConverters
            Public Class FTextEditor
                Inherits UITypeEditor
            End Class
            Public Class FileSelectTypeEditor_XLSX_OPEN
                Inherits UITypeEditor
            End Class
        End Class

    End Module

    Public NotInheritable Class CBoxEditors
        Public Class FTextEditor3
            Inherits UITypeEditor
        End Class
    End Class

End Namespace
