''' <summary>
''' Builds the fixed help and warning texts shown in message boxes. Each function appends lines to a
''' local string, uses nl as the line break, and returns the result. The three parameterless
''' functions give the drawing conversion steps, ways to reduce the entity count, and the conversion
''' limits. get_note1 places two counts into an out-of-range warning. Pairs of nl put blank lines
''' between paragraphs in the box.
''' </summary>
Module info

    ''' <summary>
    ''' Shown by the first help menu item. The heading is followed by three nl, giving two blank
    ''' lines, and each step is followed by two nl.
    ''' </summary>
    Friend Function get_help1() As String

        Dim kg As String = ""

        kg = kg & "DRAWING CONVERSION" & nl
        kg = kg & nl
        kg = kg & nl
        kg = kg & "A typical procedure for converting an AutoCAD DWG file into an ArborTrail plan is described below."
        kg = kg & nl
        kg = kg & nl
        kg = kg & "The first task is to open your AutoCAD program and load up your drawing. Select ModelSpace and View the extents of the drawing. Now save the drawing as a DWG with a new filename so that you preserve your original one on disk. "
        kg = kg & nl
        kg = kg & nl
        kg = kg & "Bearing in mind that we only want to convert the necessary parts of the drawing which are required for our tree survey, it's now a case of erasing any sections of site which are not needed. At the same time switch off any unnecessary layers such as those for a Title, Grid, Spot Heights, Contour Lines etc. Switch off anything which we do not need to see on the PDA. The less clutter, the easier and quicker it will be to work around the site with the PDA. However, keep any useful reference points such as drains, lamp posts, fencing etc."
        kg = kg & nl
        kg = kg & nl
        kg = kg & "Save the Plan again with your new filename (DWG) incase you need to come back and modify it further."
        kg = kg & nl
        kg = kg & nl
        kg = kg & "Now you need to Save it as a DXF file. Select 'Save As' from the drop down menu and select the 2000/2000LT or 2004 DXF format; save the file. You must now close the drawing within AutoCAD otherwise ArborTrail Plan Builder will not be able to access the saved file."
        kg = kg & nl
        kg = kg & nl
        kg = kg & "Open up ArborTrail Plan Builder and load in the saved DXF file."
        kg = kg & nl
        kg = kg & nl
        kg = kg & "At this point the loaded plan may be usable as it is, or it may need further modification. Take a look at the Output Entity Count, if it is very high (50,000+) then you could try switching off further layers. However, a large entity count is still usable and for a large site of say 1km square you would only be looking at a very small section of a site at a time as you work. It's a case of trying it out to see how it performs."
        kg = kg & nl
        kg = kg & nl
        kg = kg & "It's a good idea to define the tree centre layer as these will show up on the PDA as such and enable faster tree location. So you need to first select the layer which contains the tree centres and then select 'Add as a Centre Layer' button. "
        kg = kg & nl
        kg = kg & nl
        kg = kg & "Now, save the plan as an ArborTrail AQF file and try it out on the PDA (I recommend the use of an SD card to transfer files between PC and PDA, a cheap USB plugin with SD slot can be bought if you don't have an SD slot on your Laptop, PC)."

        Return kg

    End Function

    ''' <summary>
    ''' goog is placed as the number of unusable entities and boog as the total, both inserted
    ''' exactly as given, so any formatting must be done before the call. Example: goog "12" and
    ''' boog "3400" give "contains 12 entities out of 3400 total which are not usable."
    ''' </summary>
    Friend Function get_note1(ByVal goog As String, ByVal boog As String) As String

        Dim kg As String = ""

        kg = kg & "Out of Range Entities detected." & nl
        kg = kg & nl
        kg = kg & nl
        ' The coordinate limit is only stated in the text; this function checks nothing against
        ' it.
        kg = kg & "The PDA ArborTrail program can not process drawings with very large map coordinate values in excess of +/- 2,147,483,648. Such numbers are rare but can occur especially with OS base plan drawings."
        kg = kg & nl
        kg = kg & nl
        kg = kg & "The requested drawing contains " & goog & " entities out of " & boog & " total which are not usable."
        kg = kg & nl
        kg = kg & nl
        kg = kg & "To solve the problem the CAD drawing needs to be moved to a lower base point value; please refer to the manual for Plan Builder for further information."

        Return kg

    End Function

    ''' <summary>
    ''' Shown by the second help menu item. The heading line is followed by four more nl, which
    ''' leave four blank lines before the first paragraph.
    ''' </summary>
    Friend Function get_help2() As String

        Dim kg As String = ""

        kg = kg & "REDUCING THE ENTITY COUNT" & nl
        kg = kg & nl
        kg = kg & nl
        kg = kg & nl
        kg = kg & nl
        kg = kg & "The easiest and most effective way to reduce the entity count is to switch off unnecessary layers. Switch off anything which you do not need to see on the plan when in use on the PDA."
        kg = kg & nl
        kg = kg & nl
        kg = kg & "If you are only surveying a small section of a site plan then you can use the Erase function to erase the sections you dont need. In this way, a site can be divided into smaller plan segments."
        kg = kg & nl
        kg = kg & nl

        Return kg

    End Function

    ''' <summary>
    ''' Shown by the third help menu item. Each limitation line ends with two nl, and the trailing
    ''' nl pairs only add empty lines at the bottom of the box.
    ''' </summary>
    Friend Function get_help3() As String

        Dim kg As String = ""

        kg = kg & "CONVERSION LIMITATIONS" & nl
        kg = kg & nl
        kg = kg & nl
        kg = kg & nl
        kg = kg & nl
        kg = kg & "The following items are not yet implemented within the Plan Builder program." & nl
        kg = kg & nl
        kg = kg & nl
        kg = kg & "SPLINES - These may be used to represent a tree canopy outline or other items." & nl & nl
        kg = kg & "POLYLINE attributes such as ARCS (bulge), THICKNESS are ignored but Polylines in general are implemented." & nl & nl
        kg = kg & "DONUTS - Are shown as a simple circle representing the largest diameter." & nl & nl
        kg = kg & "NESTED BLOCKS - Block are only exploded by plan builder to 1 level. So any Blocks within Blocks are ignored." & nl & nl
        kg = kg & "TEXT, DIMENSIONS, REGIONS ETC - Are considered trivial for our purposes so are ignored." & nl & nl
        kg = kg & nl
        kg = kg & nl

        Return kg

    End Function

End Module
