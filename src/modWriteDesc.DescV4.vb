' Defines the layout of one description record as a structure made only of fixed-length string
' fields. The structure itself contains no code, so the record is just these fields in declaration
' order, each with the width its attribute gives. Visual Basic file functions such as FilePut and
' FileGet use those widths to place each field at a fixed character offset.
Partial Module modWriteDesc

    ''' <summary>
    ''' The widths add up to 12,775 characters per record. When a record is written with the Visual
    ''' Basic file functions, no length prefixes are written, so that sum is the record length.
    ''' Reordering, inserting, deleting or resizing any field moves every field after it, and
    ''' records already written in this layout would then be misread.
    ''' </summary>
    Structure DescV4
        ''' <summary>
        ''' The first field is at character 1. Offsets are counted from here, e.g. RecCode is at 2,
        ''' SSNum covers 3 to 6 and Pid covers 7 to 12.
        ''' </summary>
        <VBFixedString(1)> Dim DRCode As String
        <VBFixedString(1)> Dim RecCode As String
        <VBFixedString(4)> Dim SSNum As String
        <VBFixedString(6)> Dim Pid As String
        <VBFixedString(1)> Dim Condition As String
        ''' <summary>
        ''' Designation, AliasName and Stamping are three 50-character fields in a row, covering
        ''' characters 14 to 163.
        ''' </summary>
        <VBFixedString(50)> Dim Designation As String
        <VBFixedString(50)> Dim AliasName As String
        <VBFixedString(50)> Dim Stamping As String
        <VBFixedString(35)> Dim Quad As String
        <VBFixedString(4)> Dim QuadMapYr As String
        <VBFixedString(5)> Dim Application As String
        <VBFixedString(1)> Dim Satellite As String
        <VBFixedString(8)> Dim SatRptDt As String
        ''' <summary>
        ''' Country and State are two characters each. A longer value assigned here is cut to two
        ''' characters when written through the file functions, and a shorter one is padded with
        ''' spaces.
        ''' </summary>
        <VBFixedString(2)> Dim Country As String
        <VBFixedString(2)> Dim State As String
        <VBFixedString(25)> Dim County As String
        <VBFixedString(1)> Dim SurfCat As String
        <VBFixedString(2)> Dim SurfMkr As String
        <VBFixedString(2)> Dim SurfSet As String
        <VBFixedString(32)> Dim SurfSetPhrase As String
        <VBFixedString(1)> Dim StabOver As String
        <VBFixedString(1)> Dim SurfMag As String
        <VBFixedString(1)> Dim RFP As String
        <VBFixedString(4)> Dim RFPHeight As String
        <VBFixedString(2)> Dim RFPUnits As String
        <VBFixedString(4)> Dim RPDepth As String
        <VBFixedString(2)> Dim RPUnits As String
        <VBFixedString(4)> Dim SleeveDepth As String
        <VBFixedString(2)> Dim SlDepthUnits As String
        <VBFixedString(6)> Dim LogoAgcyCode As String
        <VBFixedString(6)> Dim MonAgcySymbol As String
        <VBFixedString(8)> Dim MonDate As String
        <VBFixedString(3)> Dim MonCOP As String
        <VBFixedString(6)> Dim RcvrAgcySymbol As String
        <VBFixedString(3)> Dim RcvrCOP As String
        <VBFixedString(8)> Dim RcvrDate As String
        <VBFixedString(1)> Dim Trans As String
        <VBFixedString(4)> Dim Pack As String

        ''' <summary>
        ''' The group starting here begins at character 349, after the 348 characters declared
        ''' above.
        ''' </summary>
        <VBFixedString(1)> Dim DescSource As String
        <VBFixedString(1)> Dim UdgCat As String
        <VBFixedString(2)> Dim UdgMkr As String
        <VBFixedString(2)> Dim UdgSet As String
        <VBFixedString(8)> Dim UdgSetDate As String
        <VBFixedString(1)> Dim UdgMag As String
        <VBFixedString(1)> Dim UdgStab As String
        <VBFixedString(40)> Dim UdgStamp As String
        <VBFixedString(1)> Dim Supersede As String
        <VBFixedString(1)> Dim SpecialStatus As String
        <VBFixedString(1)> Dim LoadThisDesc As String
        <VBFixedString(1)> Dim SpellCheck As String
        <VBFixedString(1)> Dim NeighborRun As String
        <VBFixedString(1)> Dim DiscrepRun As String

        ''' <summary>
        ''' The group starting here begins at character 411.
        ''' </summary>
        <VBFixedString(4)> Dim CORSID As String
        <VBFixedString(8)> Dim ModGrav As String
        <VBFixedString(8)> Dim DynHt As String
        <VBFixedString(6)> Dim HDatSuf As String
        <VBFixedString(6)> Dim HAdjAgcy As String
        <VBFixedString(6)> Dim Laplace As String
        <VBFixedString(2)> Dim DeflecYr As String

        ''' <summary>
        ''' Five 4-character SPCSZone fields alternate with 1-character fields. Discrepancy, SetCond
        ''' and Future6 to Future8 therefore sit between the zones and fix where each zone starts.
        ''' </summary>
        <VBFixedString(4)> Dim SPCSZone1 As String
        <VBFixedString(1)> Dim Discrepancy As String
        <VBFixedString(4)> Dim SPCSZone2 As String
        <VBFixedString(1)> Dim SetCond As String
        <VBFixedString(4)> Dim SPCSZone3 As String
        ''' <summary>
        ''' The Future fields are part of the layout like any other field, so they keep their width
        ''' even when they hold no value.
        ''' </summary>
        <VBFixedString(1)> Dim Future6 As String
        <VBFixedString(4)> Dim SPCSZone4 As String
        <VBFixedString(1)> Dim Future7 As String
        <VBFixedString(4)> Dim SPCSZone5 As String
        <VBFixedString(1)> Dim Future8 As String
        <VBFixedString(5)> Dim SpecCS As String
        <VBFixedString(6)> Dim RstPid As String
        <VBFixedString(50)> Dim RstDesig As String

        ''' <summary>
        ''' Each hemisphere sits in its own 1-character field before its coordinate. Hemi1 and
        ''' Latitude cover 13 characters, and Hemi2 and Longitude cover 14.
        ''' </summary>
        <VBFixedString(1)> Dim Hemi1 As String
        <VBFixedString(12)> Dim Latitude As String
        <VBFixedString(1)> Dim Hemi2 As String
        <VBFixedString(13)> Dim Longitude As String

        ''' <summary>
        ''' The height and datum group begins at character 564. Its 55 characters end at 618.
        ''' </summary>
        <VBFixedString(1)> Dim HSource As String
        <VBFixedString(2)> Dim HDat As String
        <VBFixedString(4)> Dim HEpoch As String
        <VBFixedString(8)> Dim HAdjDate As String
        <VBFixedString(1)> Dim HOrder As String
        <VBFixedString(1)> Dim HTech As String
        <VBFixedString(1)> Dim HObsChk As String
        <VBFixedString(10)> Dim OHt As String
        <VBFixedString(2)> Dim OhtUnit As String
        <VBFixedString(1)> Dim VSource As String
        <VBFixedString(2)> Dim VDatum As String
        <VBFixedString(4)> Dim VEpoch As String
        <VBFixedString(8)> Dim VAdjDt As String
        <VBFixedString(6)> Dim VAdjAgcy As String
        <VBFixedString(1)> Dim VOrder As String
        <VBFixedString(1)> Dim VClass As String
        <VBFixedString(1)> Dim VTech As String
        <VBFixedString(1)> Dim VObsChk As String
        ''' <summary>
        ''' The two 4,900-character text fields cover characters 619 to 10,418. Together they make
        ''' up most of the record, so every later offset is above 10,418.
        ''' </summary>
        <VBFixedString(4900)> Dim DescriptiveText As String
        <VBFixedString(4900)> Dim HistoricalText As String
        <VBFixedString(8)> Dim EHt As String
        ''' <summary>
        ''' FileRevision sits between EHt and EhtUnit and not next to FileVersion. Its position here
        ''' is part of the layout.
        ''' </summary>
        <VBFixedString(2)> Dim FileRevision As String
        <VBFixedString(2)> Dim EhtUnit As String
        <VBFixedString(1)> Dim ESource As String
        <VBFixedString(2)> Dim EDatum As String
        <VBFixedString(4)> Dim EEpoch As String
        <VBFixedString(8)> Dim EAdjDt As String
        <VBFixedString(6)> Dim EAdjAgcy As String
        <VBFixedString(1)> Dim EOrder As String
        <VBFixedString(1)> Dim EClass As String
        <VBFixedString(1)> Dim ETech As String
        <VBFixedString(6)> Dim VMNum As String
        <VBFixedString(10)> Dim GHt As String
        <VBFixedString(1)> Dim GSource As String
        <VBFixedString(1)> Dim GModel As String
        <VBFixedString(1)> Dim Software As String
        <VBFixedString(1)> Dim Hardware As String
        <VBFixedString(1)> Dim FmtFlag As String
        ''' <summary>
        ''' RecHistory covers characters 10,475 to 11,356.
        ''' </summary>
        <VBFixedString(882)> Dim RecHistory As String
        <VBFixedString(9)> Dim OrthoEpoch As String
        <VBFixedString(1)> Dim Subsidence As String
        <VBFixedString(8)> Dim Future9 As String
        ''' <summary>
        ''' BoxScore covers characters 11,375 to 12,494. It is the largest field after the two text
        ''' fields.
        ''' </summary>
        <VBFixedString(1120)> Dim BoxScore As String
        <VBFixedString(8)> Dim NGVD29HtM As String
        <VBFixedString(10)> Dim CorrNE As String
        <VBFixedString(1)> Dim AccScaled As String
        <VBFixedString(6)> Dim NRAh As String
        <VBFixedString(6)> Dim NRAEllip As String
        <VBFixedString(9)> Dim LRADist As String
        <VBFixedString(8)> Dim GPSObsStartDt As String
        <VBFixedString(8)> Dim GPSObsEndDt As String
        <VBFixedString(1)> Dim CorrSn As String
        <VBFixedString(3)> Dim OrthoGModel As String
        <VBFixedString(6)> Dim OGHt As String
        <VBFixedString(8)> Dim ObsGrav As String
        <VBFixedString(5)> Dim GravSigma As String
        ''' <summary>
        ''' Lat27 and Lon27 use the same 12 and 13 widths as Latitude and Longitude, but they have
        ''' no hemisphere fields of their own.
        ''' </summary>
        <VBFixedString(12)> Dim Lat27 As String
        <VBFixedString(13)> Dim Lon27 As String
        <VBFixedString(30)> Dim SubmitName As String
        <VBFixedString(6)> Dim NRAHorz As String
        <VBFixedString(6)> Dim NRADist As String
        <VBFixedString(30)> Dim SubmitEmail As String
        <VBFixedString(22)> Dim RecFileName As String
        <VBFixedString(8)> Dim VObsDt As String
        <VBFixedString(6)> Dim VMNum2 As String
        <VBFixedString(6)> Dim VMNum3 As String
        <VBFixedString(6)> Dim VMNum4 As String
        <VBFixedString(1)> Dim Photo As String
        <VBFixedString(8)> Dim UID As String
        <VBFixedString(1)> Dim OHC As String
        <VBFixedString(1)> Dim OrigBMDest As String
        <VBFixedString(1)> Dim HClass As String
        <VBFixedString(1)> Dim Restart As String
        <VBFixedString(4)> Dim LRAHorz As String
        <VBFixedString(4)> Dim LRANorth As String
        <VBFixedString(4)> Dim LRAEast As String
        <VBFixedString(4)> Dim LRAEllip As String
        <VBFixedString(6)> Dim NRANorth As String
        <VBFixedString(6)> Dim NRAEast As String
        <VBFixedString(9)> Dim Epoch As String
        ''' <summary>
        ''' FileVersion covers characters 12,770 to 12,774, just before the final marker.
        ''' </summary>
        <VBFixedString(5)> Dim FileVersion As String
        ''' <summary>
        ''' EndOfRecMkr is the last character of the record, at offset 12,775. Fields added after it
        ''' would change the record length.
        ''' </summary>
        <VBFixedString(1)> Dim EndOfRecMkr As String
    End Structure

End Module
