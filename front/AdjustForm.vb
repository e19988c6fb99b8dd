Namespace clsAdjustFormAndControl

    ''' <summary>
    ''' Scales screens drawn for 1024 x 768 to the size of the primary screen.
    ''' </summary>
    Public Class AdjustForm
        Private Const DESIGN_WIDTH As Integer = 1024
        Private Const DESIGN_HEIGHT As Integer = 768

        Private Shared Function ScaleX() As Double
            Return Screen.PrimaryScreen.Bounds.Width / DESIGN_WIDTH
        End Function

        Private Shared Function ScaleY() As Double
            Return Screen.PrimaryScreen.Bounds.Height / DESIGN_HEIGHT
        End Function

        Public Shared Function AdjustSizeByScreenResolution(ByVal designSize As Size) As Size
            Return New Size(CInt(designSize.Width * ScaleX()), CInt(designSize.Height * ScaleY()))
        End Function

        ''' <summary>
        ''' Moves and resizes the direct children of the control; a container's own children are
        ''' adjusted by a call for that container.
        ''' </summary>
        Public Shared Sub AdjustControlByScreenResolution(ByVal container As Control)
            For Each child As Control In container.Controls
                child.SetBounds(CInt(child.Left * ScaleX()), CInt(child.Top * ScaleY()), CInt(child.Width * ScaleX()), CInt(child.Height * ScaleY()))
            Next
        End Sub

        Public Shared Sub AdjustColumnInListviewByScreenResolution(ByVal listView As ListView)
            For Each column As ColumnHeader In listView.Columns
                column.Width = CInt(column.Width * ScaleX())
            Next
        End Sub
    End Class

End Namespace
