Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D
Imports System.Text

Partial Module modWriteDesc
    '
    Public Sub GetExif(strPicFileName As String, ByRef strExifRpt As String, ByRef ErrMsg As String)
        '
        'Purpose: extracts the exif in a photos tags and builds a text report file
        '
        On Error Resume Next
        ' On Error Resume Next stays active for the whole routine, so a statement that throws is
        ' skipped and the next one runs. The errHand label is reached only through the explicit
        ' GoTo statements after the file-existence check and after the bitmap is opened.
        Dim ptyDType As String

        ' There is one slot per reported field, indexes 0 to 64. Each tag writes to a fixed slot,
        ' so the report order never depends on the order of tags in the file. If a tag appears
        ' twice, the later one wins. Slots that are never filled become blank lines when joined.
        Dim piTypes(64) As String
        Dim item() As Byte

        Dim i() As Integer

        Dim sType As String

        Dim ValInt As Integer
        Dim dbVal As Double

        Dim ValStr1 As String
        Dim ValStr2 As String
        Dim ValStr3 As String
        Dim ValStr4 As String

        Dim SplDate() As String
        Dim day As String
        Dim month As String
        Dim year As String
        Dim hour As String
        Dim minute As String
        Dim second As String

        Dim dd As Double
        Dim mm As Double
        Dim ss As Double
        Dim wLat As Double
        Dim wLong As Double

        Dim i32 As Double
        Dim dr As Double

        ' On this path strExifRpt is not cleared, so the caller keeps whatever value it passed in.
        If Not My.Computer.FileSystem.FileExists(strPicFileName) Then
            ErrMsg = "File " & strPicFileName & " Not found!"
            GoTo errHand
        End If

        strExifRpt = ""

        Dim small As New System.Drawing.Bitmap(strPicFileName)
        If Err.Number <> 0 Then GoTo errHand
        ' ErrMsg is cleared only after the bitmap is opened. Any message set by the existence
        ' check is therefore never cleared here.
        ErrMsg = ""

        i = small.PropertyIdList

        For Each pi In i
            ' GetPropertyItem is called for the value, the type and the length separately. Each
            ' call reads the same tag id from the bitmap.
            item = small.GetPropertyItem(pi).Value
            ptyDType = CStr(small.GetPropertyItem(pi).Type)
            ValInt = small.GetPropertyItem(pi).Len

            Select Case pi

                'Write Exif data values

                'GPS Exif tag data
                'https://www.awaresystems.be/imaging/tiff/tifftags/privateifd/gps.html

                'GPS tags

                Case 0 'Value of this tag is 2.2.0.0. This tag mandates the presence of all other GPS tags.
                    '( 36864 tag)
                    'Value of this tag is 2.2.0.0. This tag mandates the presence of all other GPS tags.
                    sType = "GPS tag version"
                    ValStr1 = BitConverter.ToString(item)
                    ' BitConverter.ToString writes each byte as two hex digits separated by
                    ' dashes.
                    piTypes(0) = sType & Space(15) & ValStr1

                Case 1 'Indicates whether the latitude is north or south latitude.
                    '( 36865 tag)
                    sType = "North Or South Latitude"
                    ' Len is the byte count. Encoding.ASCII gives one character per byte, so the
                    ' string keeps its full length, and bytes above 127 come out as '?'.
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(1) = sType & Space(7) & ValStr1

                Case 2
                    '( 36866 tag)
                    sType = "Latitude (DMS)"
                    ' A rational is two Int32 values: numerator at offset 0, denominator at offset
                    ' 4. Each further value follows 8 bytes later. The / operator gives a Double,
                    ' so a zero denominator yields NaN or Infinity rather than throwing.
                    dd = BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4)
                    mm = BitConverter.ToInt32(item, 8) / BitConverter.ToInt32(item, 12)
                    ss = BitConverter.ToInt32(item, 16) / BitConverter.ToInt32(item, 20)
                    ' Degrees, minutes and seconds are combined into decimal degrees. For example,
                    ' 51/1, 30/1 and 36/1 give 51 + 0.5 + 0.01 = 51.51.
                    wLat = dd + (mm / 60) + (ss / 3600)
                    ' Only the degrees value is tested. A 0/0 degrees rational produces NaN, and
                    ' its string form is "NaN". The line is then written with no value.
                    If dd.ToString() = "NaN" Then
                        ValStr1 = ""
                        wLat = 0
                    Else
                        If IsNumeric(wLat) Then
                            dd = VB.Int(wLat)
                            mm = (wLat - dd) * 60
                            ss = Frac(mm) * 60
                            mm = VB.Int(mm)
                            ' The output has no separators: two digits of degrees, two of minutes,
                            ' then seconds with one decimal, written as DDMMSS.s.
                            ValStr1 = dd.ToString("00") & mm.ToString("00") & ss.ToString("00.0")
                        Else
                            ValStr1 = ""
                            wLat = 0
                        End If
                    End If

                    piTypes(2) = sType & Space(16) & ValStr1
                    ' These values are reset so they do not carry over into later tags.
                    dd = 0
                    mm = 0
                    ss = 0

                Case 3
                    '( 36867 tag)
                    sType = "East Or West Longitude"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(3) = sType & Space(8) & ValStr1

                Case 4
                    '( 36868 tag)
                    sType = "Longitude"

                    dd = BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4)
                    mm = BitConverter.ToInt32(item, 8) / BitConverter.ToInt32(item, 12)
                    ss = BitConverter.ToInt32(item, 16) / BitConverter.ToInt32(item, 20)
                    wLong = dd + (mm / 60) + (ss / 3600)

                    If dd.ToString() = "NaN" Then
                        ValStr1 = ""
                        wLong = 0
                    Else
                        If IsNumeric(wLong) Then
                            dd = VB.Int(wLong)
                            mm = (wLong - dd) * 60
                            ss = Frac(mm) * 60
                            mm = VB.Int(mm)
                            ' Longitude degrees can reach 180, so three digits are used here
                            ' instead of the two used for latitude.
                            ValStr1 = dd.ToString("000") & mm.ToString("00") & ss.ToString("00.0")
                        Else
                            ValStr1 = ""
                            wLong = 0
                        End If
                    End If

                    piTypes(4) = sType & Space(21) & ValStr1
                    dd = 0
                    mm = 0
                    ss = 0

                Case 5
                    '( 36870 tag)
                    sType = "Altitude reference"
                    ' The reference byte is shown as hex, as for the version tag.
                    ValStr1 = BitConverter.ToString(item, 0)
                    piTypes(5) = sType & Space(12) & ValStr1

                Case 6
                    '( 36870 tag)
                    sType = "Altitude"
                    dbVal = BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4)
                    ValStr1 = dbVal.ToString

                    ' Val of "NaN" or "Infinity" is 0. A zero altitude or a bad rational therefore
                    ' leaves slot 6 as an empty line instead of a labelled one.
                    If Val(ValStr1) <> 0 Then
                        piTypes(6) = sType & Space(22) & ValStr1
                    Else
                        piTypes(6) = ""
                    End If

                Case 7 'Indicates the time as UTC (Coordinated Universal Time); TimeStamp is expressed as three RATIONAL values giving the hour, minute, and second (atomic clock).
                    '( 36873 tag)
                    sType = "GPS time (atomic clock)"
                    dd = BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4)
                    mm = BitConverter.ToInt32(item, 8) / BitConverter.ToInt32(item, 12)
                    ss = BitConverter.ToInt32(item, 16) / BitConverter.ToInt32(item, 20)
                    ' The "00" format rounds. Fractional seconds such as 59.6 therefore print as
                    ' 60.
                    ValStr1 = dd.ToString("00") & ":" & mm.ToString("00") & ":" & ss.ToString("00")

                    ' An all-zero timestamp is treated as absent. The label is still written, but
                    ' with no value.
                    If ValStr1 = "00:00:00" Then
                        ValStr1 = ""
                    End If

                    piTypes(7) = sType & Space(7) & ValStr1

                Case 8 'Records the name of the satellite(s) used in the GPS measurement. Any ASCII strings can be set and the string length is not specified. If the GPS receiver can use multiple satellites for measurement, the string can contain the IDs of multiple satellites.
                    '( 36874 tag)
                    sType = "GPS satellites used"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(8) = sType & Space(11) & ValStr1

                Case 9 'Indicates the status of the GPS receiver when the image is recorded.
                    '( 36875 tag)
                    sType = "GPS receiver status"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(9) = sType & Space(12) & ValStr1

                Case 10 'Indicates GPS measurement mode.
                    '( 36876 tag)
                    sType = "GPS measurement mode"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(10) = sType & Space(10) & ValStr1

                Case 11 'This tag can be used to describe the DOP (data degree of precision) of the GPS receiver. 0 for Measurement Precision
                    '( 36877 tag)
                    sType = "Measurement precision (DOP)"
                    i32 = BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4)
                    ValStr1 = i32.ToString
                    piTypes(11) = sType & Space(4) & ValStr1

                Case 12 'Indicates the unit used to express the GPS receiver speed of movement. K=Kilometers per hour M=Miles per hour N=Knots
                    '( 36878 tag)
                    sType = "Speed unit"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(12) = sType & Space(20) & ValStr1

                Case 13 'Value of this tag indicates the speed of GPS receiver movement.
                    '( 36880 tag)
                    sType = "Speed of GPS receiver"
                    i32 = BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4)
                    ValStr1 = i32.ToString
                    piTypes(13) = sType & Space(9) & ValStr1

                Case 18 'Value of this tag indicates the reference coordinate system used while surveying is executed for latitude, longitude and altitude.
                    'Local coordinate system is used in the case where the reference coordinate sysytem is not used in surveying.
                    '( 36882 tag)
                    sType = "GPS map datum"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    ' Up to tag 13 the slot index equals the GPS tag number. From here on the
                    ' slots are sequential instead, so tag 18 goes to slot 14, tag 24 to 15, and
                    ' so on. GPS tags without a Case are not reported.
                    piTypes(14) = sType & Space(17) & ValStr1

                Case 24
                    '( 36881 tag)
                    sType = "Azimuth"
                    i32 = BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4)
                    ValStr1 = i32.ToString
                    piTypes(15) = sType & Space(23) & ValStr1

                Case 27 'This tag states the name of the method used for location finding.
                    '( 36886 tag)
                    '
                    sType = "GPS processing method"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(16) = sType & Space(9) & ValStr1

                Case 29 'This tag information shows the date of GPS when the image is recorded. The format is "YYYY:MM:DD" (10 bytes of ASCII string+NUL).
                    'Ex: The GPS datestamp was recorded on May 1, 2001 (dated 05/01/2001). In the 36884 tag, value '2001:05:01' is recorded.
                    '( 36884 tag)

                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)

                    If InStr(ValStr1, ":") > 0 Then
                        ' A "YYYY:MM:DD" value splits into three parts. At least three are needed
                        ' before any part is read, and the result is "#MM/DD/YYYY#".
                        SplDate = Split(ValStr1, ":")
                        If UBound(SplDate) > 1 Then
                            year = SplDate(0)
                            month = Fmt(SplDate(1), "00")
                            ' Taking the first two characters drops anything after the day, such
                            ' as a trailing NUL.
                            day = Fmt(Trim$(Left(SplDate(2), 2)), "00")
                            ValStr1 = "#" & month & "/" & day & "/" & year & "#"
                        End If
                    Else
                        'date and time format
                        ' 0000:00:00 00:00:00
                        ValStr1 = "#" & Mid(ValStr1, 6, 2) & "/" & Mid(ValStr1, 9, 2) & "/" & Left(ValStr1, 4) & " " & Mid(ValStr1, 12, 8) & "#"

                    End If
                    sType = "GPS date"
                    piTypes(17) = sType & Space(22) & ValStr1

                Case 30 'If the GPS receiver made a differential correction Code 1 (xx) is added on the basis of acquired GPS information data, and positional information of a measured reference station and is stored in the same image file.
                    '(36885 tag)
                    sType = "GPS differential correction"
                    ' The correction code is read as the first 16-bit integer of the item. It is
                    ' not read as a rational.
                    ValStr1 = (BitConverter.ToInt16(item, 0)).ToString
                    piTypes(18) = sType & Space(3) & ValStr1

                Case 31
                    '(36910 tag)
                    sType = "Horiz positioning error (m)"
                    i32 = BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4)
                    ValStr1 = i32.ToString
                    piTypes(19) = sType & Space(3) & ValStr1


                Case 256   '0x0100(=256) ImageWidth Int16 or Int32 Image width
                    ' PropertyItem type 3 is a 16-bit unsigned value and any other type is read as
                    ' 32-bit. ptyDType holds the type as text, so it is converted back to a number
                    ' for the comparison.
                    If CDbl(ptyDType) = 3 Then
                        ValStr1 = BitConverter.ToInt16(item, 0).ToString
                    Else
                        ValStr1 = BitConverter.ToInt32(item, 0).ToString
                    End If
                    sType = "Image width"
                    ' Width and height always occupy slots 20 and 21. Slot 22 is never written and
                    ' always stays a blank line.
                    piTypes(20) = sType & Space(19) & ValStr1

                Case 257   '0x0101(=257) ImageLength/height Int16 or Int32 Image height
                    If CDbl(ptyDType) = 3 Then
                        ValStr1 = BitConverter.ToInt16(item, 0).ToString
                    Else
                        ValStr1 = BitConverter.ToInt32(item, 0).ToString
                    End If

                    sType = "Image height"
                    piTypes(21) = sType & Space(18) & ValStr1

                Case 270 '0x010E(=270) ImageDescription String Describes image

                    sType = "Image title"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)

                    ' NULs are removed before the blank test. A title made only of NULs and spaces
                    ' therefore gives an empty line instead of a labelled one.
                    ValStr1 = Replace(ValStr1, vbNullChar, "")

                    If Trim(ValStr1) = "" Then
                        piTypes(23) = ""
                    Else
                        piTypes(23) = sType & Space(19) & ValStr1
                    End If

                Case 271   '0x010F(=271) Make String Manufacturer of image input equipment
                    'Make and model: Comma separated values.
                    'Comma separated values of all the shot with the same pair of make and model.
                    'Values are readed from a small format image (160x120).

                    sType = "Make"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(24) = sType & Space(26) & ValStr1

                Case 272   '0x0110(=272) Model String Model of image input equipment
                    'Make And Model

                    'Image title and Image description. Values are readed from a small format image (160x120)
                    sType = "Model"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(25) = sType & Space(25) & ValStr1

                Case 274   '0x0112(=274) Orientation Int16 Orientation of image
                    'Sample: there are 8 common orientations read from the EXIF.
                    '0: Unknow
                    '1: top-left
                    '2: top-right
                    '3: bottom-right
                    '4: bottom-left
                    '5: left-top
                    '6: right-top
                    '7: right-bottom
                    '8: left-bottom

                    sType = "Orientation"
                    ' Orientation is read as a 16-bit value from the first two bytes.
                    ValStr1 = BitConverter.ToInt16(item, 0).ToString
                    piTypes(26) = sType & Space(19) & ValStr1

                Case 282   '0x011A(=282) XResolution Rational Image resolution in width

                    sType = "Horizontal Resolution"
                    ValStr1 = BitConverter.ToInt16(item, 0).ToString
                    piTypes(27) = sType & Space(9) & ValStr1

                Case 283   '0x011B(=283) YResolution Rational Image resolution in height
                    sType = "Vertical Resolution"
                    ValStr1 = BitConverter.ToInt16(item, 0).ToString
                    piTypes(28) = sType & Space(11) & ValStr1

                Case 305   '0x0131(=305) Software String Software used
                    sType = "Software used"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(29) = sType & Space(17) & ValStr1

                Case 306   '0x0132(=306) DateTime String File change date and time
                    sType = "File date change"

                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    If InStr(ValStr1, ":") > 0 Then
                        'date and time format
                        ' 0000:00:00 00:00:00
                        'iMdy 4 yyyy, 2 dd, 2 pos 5, 6 mm pos 5, 2 pos 7, 2 pos 8 space pos 10 time  8 char
                        SplDate = Split(ValStr1, ":")
                        ' At least five parts are needed because parts 3 and 4 are read. With
                        ' fewer parts, the raw string is written unchanged.
                        If UBound(SplDate) > 3 Then
                            year = SplDate(0)
                            month = SplDate(1)
                            day = Trim$(Left(SplDate(2), 2))
                            hour = Trim$(Right(SplDate(2), 2))
                            minute = Fmt(SplDate(3), "00")
                            second = Fmt(SplDate(4), "00")
                            ValStr1 = "#" & month & "/" & day & "/" & year & " " & hour & ":" & minute & ":" & second & "#"
                        End If
                    Else
                        'date and time format
                        ' 0000:00:00 00:00:00
                        'iMdy 4 yyyy, 2 dd, 2 pos 5, 6 mm pos 5, 2 pos 7, 2 pos 8 space pos 10 time  8 char
                        If Len(ValStr1) > 10 Then
                            ValStr1 = "#" & Mid(ValStr1, 6, 2) & "/" & Mid(ValStr1, 9, 2) & "/" & Left(ValStr1, 4) & " " & Mid(ValStr1, 12, 8) & "#"
                        End If
                    End If
                    piTypes(30) = sType & Space(14) & ValStr1

                Case 315   '0x013B(=315) Artist String Person who created the image
                    sType = "Artist"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(31) = sType & Space(24) & ValStr1

                Case 33432 '0x8298(=33432) Copyright String Copyright holder
                    sType = "Copywrite holder"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(32) = sType & Space(14) & ValStr1

                Case 33434 '0x829A(=33434) ExposureTime Rational Exposure time
                    sType = "Exposure time (sec)"
                    ' Exposure is numerator over denominator. For example, 1/250 gives 0.004. The
                    ' denominator's ToString is converted back to a number for the division.
                    ValStr1 = (BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4).ToString)
                    piTypes(33) = sType & Space(11) & ValStr1

                Case 33437 '0x829D(=33437) FNumber Rational F-Number

                    sType = "F-stop"
                    ValStr1 = (BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4).ToString)
                    piTypes(34) = sType & Space(24) & ValStr1

                Case 34850 '0x8822(=34850) ExposureProgram Int16 Exposure program
                    'Different software expose objects in different ways. I try to define here for each single value
                    'the idea behind the software. This is copied from msdn.microsoft.com and adapted
                    sType = "Exposure program"
                    ValStr1 = BitConverter.ToInt16(item, 0).ToString
                    piTypes(35) = sType & Space(14) & ValStr1

                Case 34867 '0x8827(=34867) ISOSpeedRatings Int16 ISO speed
                    sType = "ISO speed"
                    ValStr1 = BitConverter.ToUInt16(item, 0).ToString
                    piTypes(36) = sType & Space(21) & ValStr1

                Case 36864 '0x9000(=36864) ExifVer Undefined Exif version
                    sType = "Exif version"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(37) = sType & Space(18) & ValStr1

                Case 36867 '0x9003(=36867) DateTimeOriginal String Date and time when original image was generated
                    sType = "Date taken"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)

                    If InStr(ValStr1, ":") > 0 Then
                        'date and time format
                        ' 0000:00:00 00:00:00
                        'iMdy 4 yyyy, 2 dd, 2 pos 5, 6 mm pos 5, 2 pos 7, 2 pos 8 space pos 10 time  8 char
                        SplDate = Split(ValStr1, ":")
                        ' As for the file date, five parts are needed. Otherwise the raw value is
                        ' kept.
                        If UBound(SplDate) > 3 Then
                            year = SplDate(0)
                            month = SplDate(1)
                            day = Trim$(Left(SplDate(2), 2))
                            hour = Trim$(Right(SplDate(2), 2))
                            minute = Fmt(SplDate(3), "00")
                            second = Fmt(SplDate(4), "00")
                            ValStr1 = "#" & month & "/" & day & "/" & year & " " & hour & ":" & minute & ":" & second & "#"
                        End If
                    Else
                        ' Unlike the file date, this branch has no length check. A short value
                        ' yields a partly empty "#//#" form.
                        ValStr1 = "#" & Mid(ValStr1, 6, 2) & "/" & Mid(ValStr1, 9, 2) & "/" & Left(ValStr1, 4) & " " & Mid(ValStr1, 12, 8) & "#"

                    End If

                    piTypes(38) = sType & Space(20) & ValStr1


                Case 36881 '0x9011(=36881) ?? Rational Not defined in .net library?
                    'Comment: Don't understand. Different image size and compression in IrfanView
                    'and Explorer. This is a not defined value so don't bother to much about it...

                    'See 786: Samsung 0902009600100010 0x0009 Int8u[9] UTC offset or GMT time offset.
                    sType = "UTC offset"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)

                    piTypes(39) = sType & Space(20) & ValStr1

                Case 37377 '0x9201(=37377) ?? Rational
                    sType = "Shutter speed"
                    ValStr1 = (BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4).ToString)
                    piTypes(40) = sType & Space(17) & ValStr1

                Case 37378 '0x9202(=37378) ?? Rational Not defined in .net library?
                    sType = "Aperture"
                    ValStr1 = (BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4).ToString)
                    piTypes(41) = sType & Space(22) & ValStr1


                Case 37379 '0x9203(=37379) ?? Rational Not defined in .net library?
                    sType = "Brightness"
                    dr = (BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4))
                    ValStr1 = dr.ToString
                    piTypes(42) = sType & Space(20) & ValStr1

                Case 37382 '0x9206(=37382) SubjectDistance Rational Distance to focus point
                    'Comment: This value gives the distance from the camera to the subject in meters
                    '(Not implemented in the MS .net library)
                    sType = "Subject distance"
                    dr = BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4)
                    ValStr1 = dr.ToString
                    piTypes(43) = sType & Space(14) & ValStr1

                Case 37383 '0x9207(=37383) ?? Not defined in .net library?
                    sType = "Metering mode"
                    ValStr1 = BitConverter.ToInt16(item, 0).ToString
                    piTypes(44) = sType & Space(17) & ValStr1

                Case 37384 '0x9208(=37384) ?? Not defined in .net library?
                    '0 6504 sunny 4 fluorescent or warm white (3000 - 3500 K)
                    '1 6504 fluorescent or cool white (3700 - 4200 K)
                    '2 4150 60 W tungsten (household lamp)
                    '3 2800 100 W tungsten or halogen
                    '4 5300 flash
                    sType = "Light source"
                    ValStr1 = BitConverter.ToInt16(item, 0).ToString
                    piTypes(45) = sType & Space(18) & ValStr1

                Case 37385 'Values
                    sType = "Flash"
                    ValStr1 = BitConverter.ToInt16(item, 0).ToString
                    piTypes(46) = sType & Space(25) & ValStr1

                Case 37888 '0x9400(=37888) temperature
                    sType = "Temperature"
                    dr = (BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4))
                    ValStr1 = dr.ToString
                    piTypes(47) = sType & Space(19) & ValStr1

                Case 37889 '0x9401(=37889) humidity
                    sType = "Humidity"
                    dr = (BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4))
                    ValStr1 = dr.ToString
                    piTypes(48) = sType & Space(22) & ValStr1


                Case 37890 '0x9402(=37890) pressure
                    sType = "Pressure"
                    dr = (BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4))
                    ValStr1 = dr.ToString
                    piTypes(49) = sType & Space(22) & ValStr1

                Case 37891 '0x9403(=37891) Water depth
                    sType = "Water depth"
                    dr = (BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4))
                    ValStr1 = dr.ToString
                    piTypes(50) = sType & Space(19) & ValStr1

                Case 37892 '0x9404(=37892) Acceleration in (mg)
                    sType = "Acceleration"
                    dr = (BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4))
                    ValStr1 = dr.ToString
                    piTypes(51) = sType & Space(18) & ValStr1

                Case 37893 '0x9405(=37893) CameraElevationAngle Camera elevation angle
                    sType = "Camera elevation angle"
                    dr = (BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4))
                    ValStr1 = dr.ToString
                    piTypes(52) = sType & Space(8) & ValStr1

                Case 41987 '0xA403(=41987) WhiteBalance Int16 White Balance
                    '0 auto
                    '1 manual
                    sType = "White balance"
                    ValStr1 = BitConverter.ToInt16(item, 0).ToString
                    piTypes(53) = sType & Space(17) & ValStr1

                Case 41988 '0xA404(=41988) DigitalZoomRatio Rational Digital zoom ratio
                    sType = "Digital zoom ratio"
                    dr = (BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4))
                    ValStr1 = dr.ToString
                    piTypes(54) = sType & Space(12) & ValStr1

                Case 41989 '0xA405(=41989) FocalLengthIn35mmFilm Int16 Focal length
                    sType = "Focal length"
                    ValStr1 = BitConverter.ToInt16(item, 0).ToString
                    piTypes(55) = sType & Space(18) & ValStr1

                Case 41993 '0XA409
                    '0 normal process
                    '1 low saturation
                    '2 high saturation
                    sType = "Saturation"
                    ValStr1 = BitConverter.ToInt16(item, 0).ToString
                    piTypes(56) = sType & Space(20) & ValStr1

                Case 41994 'oxA40A
                    '0: normal
                    '1: soft
                    '2: hard
                    sType = "Sharpness"
                    ValStr1 = BitConverter.ToInt16(item, 0).ToString
                    piTypes(57) = sType & Space(21) & ValStr1

                Case 42016 '0xA420
                    sType = "Image unique ID"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(58) = sType & Space(15) & ValStr1

                Case 42032 '0xA430
                    sType = "Camera owner name"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(59) = sType & Space(13) & ValStr1

                Case 42033 '0xA431
                    sType = "Body serial number"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(60) = sType & Space(12) & ValStr1

                Case 42034 '0xA432
                    sType = "Lens specification"
                    dr = (BitConverter.ToInt32(item, 0) / BitConverter.ToInt32(item, 4))
                    ValStr1 = dr.ToString
                    dr = (BitConverter.ToInt32(item, 8) / BitConverter.ToInt32(item, 12))
                    ValStr2 = dr.ToString
                    dr = (BitConverter.ToInt32(item, 16) / BitConverter.ToInt32(item, 20))
                    ValStr3 = dr.ToString
                    dr = (BitConverter.ToInt32(item, 24) / BitConverter.ToInt32(item, 28))
                    ValStr4 = dr.ToString
                    ' LensSpecification holds four rationals, 32 bytes in all: minimum focal
                    ' length, maximum focal length, minimum F-number at minimum focal length, and
                    ' minimum F-number at maximum focal length. They are written space-separated
                    ' in that order.
                    piTypes(61) = sType & Space(12) & ValStr1 & " " & ValStr2 & " " & ValStr3 & " " & ValStr4

                Case 42035 '0xA433
                    sType = "Lens make"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(62) = sType & Space(21) & ValStr1

                Case 42036 '0xA434
                    sType = "Lens model"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(63) = sType & Space(20) & ValStr1

                Case 42037 '0xa435
                    sType = "Lens serial number"
                    ValStr1 = Left(Encoding.ASCII.GetString(item), ValInt)
                    piTypes(64) = sType & Space(12) & ValStr1

            End Select

        Next

        'Image lacks image width or height
        If piTypes(20) = "" Then
            sType = "Image width"
            ValStr1 = small.Width.ToString
            piTypes(20) = sType & Space(19) & ValStr1
        End If

        If piTypes(21) = "" Then
            sType = "Image height"
            ValStr1 = small.Height.ToString
            piTypes(21) = sType & Space(18) & ValStr1
        End If


        ' Join keeps every slot, including empty ones. Callers therefore get exactly 65 lines, and
        ' each field always sits on the same line.
        strExifRpt = Join(piTypes, vbNewLine)
        ' Encoding.ASCII keeps the terminating NUL that ends EXIF ASCII values. This strips the
        ' NUL from every line at once, instead of per tag.
        strExifRpt = Replace(strExifRpt, vbNullChar, "")

        ' A Bitmap opened from a path holds the file open until it is disposed. Disposing here
        ' releases the photo before the routine returns.
        small.Dispose()

        Exit Sub

errHand:
        ' SaveErrorInfo receives ErrMsg before it is replaced. This is the only place that keeps
        ' the file-not-found text.
        SaveErrorInfo(Err.Description, ErrMsg, "modPhoto", "GetExif")

        ' The caller receives the error description followed by the routine's location on a new
        ' line.
        ErrMsg = Err.Description & vbNewLine & "modphoto.GetExif"
    End Sub

End Module
