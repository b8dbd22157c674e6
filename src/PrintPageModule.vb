''' <summary>
''' Printer pages under Mono: libgdiplus draws text on a printer page in points whatever the
''' PageUnit, while lines follow the PageUnit (Display = 1/100 inch), so printed text came out
''' 100/72 too large and away from its lines. On a printer page the unit is made the point and the
''' world transform scales it by 0.72: one unit stays 1/100 inch (the same on Windows) and text
''' and lines agree. Previews (drawn on bitmaps) are left as they are.
''' </summary>
Module PrintPageModule
    Private Const PT_PER_UNIT As Single = 0.72F

    ''' <summary>Sets up a printer page (not a preview page) at the start of PrintPage.</summary>
    Sub SetPrintPageUnit(ByVal g As Graphics)
        g.PageUnit = GraphicsUnit.Point
        ResetPrintTransform(g)
    End Sub

    ''' <summary>ResetTransform for the print drawing code: a printer page keeps its scale.</summary>
    Sub ResetPrintTransform(ByVal g As Graphics)
        g.ResetTransform()
        If g.PageUnit = GraphicsUnit.Point Then g.ScaleTransform(PT_PER_UNIT, PT_PER_UNIT)
    End Sub
End Module
