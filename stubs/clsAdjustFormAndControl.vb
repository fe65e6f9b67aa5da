' Stand-in for the maker's clsAdjustFormAndControl library: the helpers that fit a form, its controls
' and its list-view columns to the screen resolution, rebuilt from their callers in src/.
' The forms pass their design size (FORM_WIDTH x FORM_HEIGHT) and then ask for their controls and
' list columns to be scaled by the same factor. This rebuild works for one screen whose resolution
' is the one the forms were designed for, so the factor is 1: the form gets exactly the design size
' it passes in, and controls and columns keep the sizes and positions the designer gave them.
' AdjustForm is a Module so that files importing only the namespace clsAdjustFormAndControl can call
' its members unqualified, as frmDisplayReserveList and frmListMaterialMinimumStock do.
Namespace clsAdjustFormAndControl

    Public Module AdjustForm

        ''' <summary>
        ''' The size a form should take for its design size on this screen: the design size itself
        ''' (scale factor 1).
        ''' </summary>
        Public Function AdjustSizeByScreenResolution(ByVal designSize As Size) As Size
            Return New Size(designSize.Width, designSize.Height)
        End Function

        ''' <summary>
        ''' Scales the child controls of a form or container by the screen factor. With the factor 1
        ''' every control keeps its designer size, position and font.
        ''' </summary>
        Public Sub AdjustControlByScreenResolution(ByVal container As Control)
            If container Is Nothing Then Throw New ArgumentNullException("container")
        End Sub

        ''' <summary>
        ''' Scales the column widths of a list view by the screen factor. With the factor 1 every
        ''' column keeps its designer width.
        ''' </summary>
        Public Sub AdjustColumnInListviewByScreenResolution(ByVal listView As ListView)
            If listView Is Nothing Then Throw New ArgumentNullException("listView")
        End Sub

    End Module

End Namespace
