''' <summary>
''' Keeps a fixed two-way mapping between numeric license model IDs and their model description
''' strings, held in one private array of id/description pairs. Callers can walk the table by array
''' index using GetSize, GetModelID and GetModelDesc, or look up directly in either direction, where
''' a miss throws an exception instead of returning a default. IDs are not contiguous, so an array
''' index and a model ID are different things: index 2 holds ID 4. Nothing ever modifies the array
''' after construction, so every method reads the same 76 entries.
''' </summary>
Public Class LicenseModelMap

    ''' <summary>
    ''' Each entry pairs an ID with a description, and both IDs and descriptions are distinct, so
    ''' each lookup has at most one match. IDs rise with array order but skip values such as 3, 10,
    ''' 17, 25, 39 and 46 to 64, so the array has 76 entries while the largest ID is 100. Adding an
    ''' entry changes GetSize and possibly GetLargestModelID.
    ''' </summary>
    Private modelTable() As modelTableStruct = {New modelTableStruct(1, "MS2726C"), _
                                                New modelTableStruct(2, "3-69593-3"), _
                                                New modelTableStruct(4, "DESIGN"), _
                                                New modelTableStruct(5, "3-69593-4"), _
                                                New modelTableStruct(6, "MS2725C"), _
                                                New modelTableStruct(7, "MS2724C"), _
                                                New modelTableStruct(8, "MS2723C"), _
                                                New modelTableStruct(9, "MS2722C"), _
                                                New modelTableStruct(11, "3-69593-6"), _
                                                New modelTableStruct(12, "3-69593-7"), _
                                                New modelTableStruct(13, "MS2038C"), _
                                                New modelTableStruct(14, "MS2036C"), _
                                                New modelTableStruct(15, "MS2028C"), _
                                                New modelTableStruct(16, "MS2026C"), _
                                                New modelTableStruct(18, "MW82119A"), _
                                                New modelTableStruct(19, "MS2720T"), _
                                                New modelTableStruct(20, "3-72816-3"), _
                                                New modelTableStruct(21, "3-72817-4"), _
                                                New modelTableStruct(22, "3-72817-3"), _
                                                New modelTableStruct(23, "3-72818-3"), _
                                                New modelTableStruct(24, "3-72818-4"), _
                                                New modelTableStruct(26, "3-73775-3"), _
                                                New modelTableStruct(27, "3-71961-3"), _
                                                New modelTableStruct(28, "3-71961-5"), _
                                                New modelTableStruct(29, "3-71961-4"), _
                                                New modelTableStruct(30, "3-71962-3"), _
                                                New modelTableStruct(31, "3-71962-4"), _
                                                New modelTableStruct(32, "3-71962-5"), _
                                                New modelTableStruct(33, "3-75157-3"), _
                                                New modelTableStruct(34, "MA2700A"), _
                                                New modelTableStruct(35, "16DD50-2.75-R"), _
                                                New modelTableStruct(36, "16DD50-4.0-R"), _
                                                New modelTableStruct(37, "S331L"), _
                                                New modelTableStruct(38, "3-72324"), _
                                                New modelTableStruct(40, "MS2027C"), _
                                                New modelTableStruct(41, "MA82103A"), _
                                                New modelTableStruct(42, "MS2037C"), _
                                                New modelTableStruct(43, "2000-1724-R"), _
                                                New modelTableStruct(44, "MT8220T"), _
                                                New modelTableStruct(45, "67198-5"), _
                                                New modelTableStruct(65, "MW82119B"), _
                                                New modelTableStruct(66, "MS2711E"), _
                                                New modelTableStruct(67, "MS2712E"), _
                                                New modelTableStruct(68, "MS2713E"), _
                                                New modelTableStruct(69, "MT8212E"), _
                                                New modelTableStruct(70, "MT8213E"), _
                                                New modelTableStruct(71, "S331E"), _
                                                New modelTableStruct(72, "S361E"), _
                                                New modelTableStruct(73, "S332E"), _
                                                New modelTableStruct(74, "S362E"), _
                                                New modelTableStruct(75, "S412E"), _
                                                New modelTableStruct(76, "MT8221B"), _
                                                New modelTableStruct(77, "MT8222B"), _
                                                New modelTableStruct(78, "MS2034B"), _
                                                New modelTableStruct(79, "MS2035B"), _
                                                New modelTableStruct(80, "MS27101A"), _
                                                New modelTableStruct(81, "MS27102A"), _
                                                New modelTableStruct(82, "MS27103A"), _
                                                New modelTableStruct(83, "MA24218A"), _
                                                New modelTableStruct(84, "NI USB-5684"), _
                                                New modelTableStruct(85, "NI USB-5683"), _
                                                New modelTableStruct(86, "MA24208A"), _
                                                New modelTableStruct(87, "MS2024B"), _
                                                New modelTableStruct(88, "MS2025B"), _
                                                New modelTableStruct(89, "S820E"), _
                                                New modelTableStruct(90, "MA24330A"), _
                                                New modelTableStruct(91, "MA24340A"), _
                                                New modelTableStruct(92, "MA24350A"), _
                                                New modelTableStruct(93, "MS27100A"), _
                                                New modelTableStruct(94, "SC8268"), _
                                                New modelTableStruct(95, "MS46524B"), _
                                                New modelTableStruct(96, "MS46522B"), _
                                                New modelTableStruct(97, "MS46122B"), _
                                                New modelTableStruct(98, "MS46322B"), _
                                                New modelTableStruct(99, "S331P"), _
                                                New modelTableStruct(100, "MS46121B")}

    ''' <summary>
    ''' The constructor takes Object parameters and relies on implicit conversion when assigning
    ''' them to the Integer and String fields, so a value that cannot convert fails at construction
    ''' time.
    ''' </summary>
    Private Structure modelTableStruct
        Public id As Integer
        Public desc As String

        Sub New(ByVal i As Object, ByVal d As Object)
            id = i
            desc = d
        End Sub

    End Structure

    ''' <summary>
    ''' Linear scan that keeps the running maximum, starting from 0. With the current table it
    ''' returns 100, from the last entry. If every ID were zero or negative it would return 0.
    ''' </summary>
    Public Function GetLargestModelID() As Integer
        Dim lID As Integer = 0
        Dim i As Integer

        For i = 0 To UBound(modelTable)
            If (modelTable(i).id > lID) Then
                lID = modelTable(i).id
            End If
        Next

        Return lID

    End Function

    ''' <summary>
    ''' Returns UBound, which is the highest valid index and one less than the entry count: 75 for
    ''' the 76 entries here. Callers loop "0 To GetSize()" inclusive to visit every entry.
    ''' </summary>
    Public Function GetSize() As Integer
        Dim iSize As Integer = UBound(modelTable)

        Return iSize
    End Function

    ''' <summary>
    ''' Only the upper bound is compared. GetModelID(75) returns 100 and GetModelID(76) returns -1,
    ''' while a negative index goes straight to the array access.
    ''' </summary>
    Public Function GetModelID(ByVal ind As Integer) As Integer
        If ind > GetSize() Then
            Return -1
        Else
            Return modelTable(ind).id
        End If
    End Function

    ''' <summary>
    ''' Same bounds rule as GetModelID, but an out-of-range index past the end yields an empty
    ''' string instead of -1.
    ''' </summary>
    Public Function GetModelDesc(ByVal ind As Integer) As String
        If ind > GetSize() Then
            Return ""
        Else
            Return modelTable(ind).desc
        End If
    End Function

    ''' <summary>
    ''' Scans in array order and returns the first description whose ID matches. An ID that is
    ''' absent from the table, such as 3, falls through the loop and raises a general Exception, so
    ''' callers must catch it or pass only known IDs.
    ''' </summary>
    Public Function GetModelDescFromLicenseModelID(ByVal licenseModelID As Integer) As String
        Dim s As Object = ""
        Dim i As Integer

        For i = 0 To UBound(modelTable)
            If modelTable(i).id = licenseModelID Then
                s = modelTable(i).desc
                Return s
            End If
        Next
        Throw New Exception("Failed to find Model Description")
    End Function

    ''' <summary>
    ''' Uses String.Equals, which is an ordinal, case-sensitive comparison, so a lowercase or
    ''' space-padded description does not match. A Nothing argument never equals any entry, so it
    ''' ends in the same exception as any other unknown description.
    ''' </summary>
    Public Function GetLicenseModelIDFromModelDesc(ByVal modelDesc As String) As Integer
        Dim id As Object = 0
        Dim i As Integer

        For i = 0 To UBound(modelTable)
            If modelTable(i).desc.Equals(modelDesc) Then
                id = modelTable(i).id
                Return id
            End If
        Next
        Throw New Exception("Failed to find License Model ID")
    End Function

End Class
