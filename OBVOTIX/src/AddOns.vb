''' <summary>
''' Decides whether an imaging add-on is enabled from the shared ImagingAddOns value: 1 enables only
''' jmEAppeal, 2 only jmCriminalEFile, 3 both, 5 to 7 any add-on, and every other value gives False.
''' </summary>
Module AddOns
	Public Enum ImgAddOn As Integer
		jmEAppeal = 1
		jmCriminalEFile = 2
		jmProbClient = 4
	End Enum

	Public Function CheckForAddOn(ByVal prmAddOn As ImgAddOn) As Boolean
		CheckForAddOn = False
		Dim intValue As Integer = ImagingSharedSubs.ImagingAddOns
		Select Case intValue
			Case 1
				CheckForAddOn = (prmAddOn = ImgAddOn.jmEAppeal)
			Case 2
				CheckForAddOn = (prmAddOn = ImgAddOn.jmCriminalEFile)
			Case 3
				CheckForAddOn = (prmAddOn = ImgAddOn.jmEAppeal) Or _
					(prmAddOn = ImgAddOn.jmCriminalEFile)
			Case 4
				CheckForAddOn = False
			Case 5
				CheckForAddOn = True
			Case 6
				CheckForAddOn = True
			Case 7
				CheckForAddOn = True
		End Select
	End Function
End Module
