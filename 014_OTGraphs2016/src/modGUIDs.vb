''' <summary>
''' Holds the fixed identifier strings for the graph library: one for the assembly, then a class
''' identifier and a matching interface identifier for each listed class. Every value is a Friend
''' constant in hyphenated GUID form without braces, so it can be used only inside this assembly.
''' Visual Basic copies a constant's value into each place that names it. The module has no code and
''' no state, so other code gets these same values by name on every build.
''' </summary>
Module modGUIDs

  ''' <summary>
  ''' Identifies the assembly itself rather than any one class. It uses the same layout as every
  ''' pair below: hexadecimal groups of 8, 4, 4, 4 and 12 digits, which is 32 digits plus 4 hyphens,
  ''' 36 characters in all.
  ''' </summary>
  Friend Const ASSEMBLY_GUID As String = "789577A7-9943-40C7-A477-C773C173BEC6"

  '''''''''''''''''''''''''''''''''''''''''''''''''''''''
  ' --- ORGANIZE BY INHERITANCE FOR THOSE AT THE TOP ---
  '''''''''''''''''''''''''''''''''''''''''''''''''''''''

  ''OTMeans-------------------- 

  '--- CDrawAlert ---
  Friend Const CDrawAlertClassId As String = "37E47B18-37C9-40DA-AF65-F7EF784E9B4D"
  ''' <summary>
  ''' Each entry pairs the class identifier on the line above with this interface identifier. A new
  ''' entry needs a newly generated pair of values. Copying an existing value would give two names
  ''' the same identifier.
  ''' </summary>
  Friend Const CDrawAlertInterfaceId As String = "E83166A7-8C73-4A9E-901E-48CE3736D4C4"

  '--- CDrawEights ---
  Friend Const CDrawEightsClassId As String = "586E13C0-5AE6-424D-9A68-A74AE3233FEF"
  Friend Const CDrawEightsInterfaceId As String = "0C4A91D6-F9F4-4A84-90DF-CBA3D90639E8"

  '--- CDrawFibonacciRetracements ---
  Friend Const CDrawFibonacciRetracementsClassId As String = "80913E81-CBAE-4D99-A210-8BF6454FAAC6"
  Friend Const CDrawFibonacciRetracementsInterfaceId As String = "201732C7-20AF-45C6-BCA9-D36358951638"

  '--- CDrawEquityCurve ---
  Friend Const CDrawEquityCurveClassId As String = "45E12F61-B29F-4183-8DF2-C759877E4020"
  Friend Const CDrawEquityCurveInterfaceId As String = "27585790-45DA-4E63-B8AA-3351DB2D7451"

  '--- CDrawFulcrum ---
  Friend Const CDrawFulcrumClassId As String = "93C5E054-ADEF-4610-810E-6143A44C7896"
  Friend Const CDrawFulcrumInterfaceId As String = "80A83E20-42C5-415B-904B-80A3D229A125"

  '--- CDrawRewardRisk ---
  Friend Const CDrawRewardRiskClassId As String = "DDEE7274-68C2-4706-BC9D-CE51A9B08F53"
  Friend Const CDrawRewardRiskInterfaceId As String = "CC9F0897-DB58-4829-B598-AF7DB05C6C80"

  '--- CDrawSignal ---
  Friend Const CDrawSignalClassId As String = "BA2D645C-BFF5-433E-BBBD-ABD08E4980C2"
  Friend Const CDrawSignalInterfaceId As String = "1576488F-FB76-43F7-B238-58FEE5ADE86D"

  '--- CDrawStrategyFinderCurve ---
  Friend Const CDrawStrategyFinderCurveClassId As String = "2A2C20D7-7258-4851-87D0-B0D79BBCA2D2"
  Friend Const CDrawStrategyFinderCurveInterfaceId As String = "C441C492-EFDF-4885-8BEB-543428166534"

  '--- CDrawTrendline ---
  Friend Const CDrawTrendlineClassId As String = "9C2D5568-46D2-41D8-A2F2-B07F91721DB2"
  Friend Const CDrawTrendlineInterfaceId As String = "7445DD59-8DDD-435C-966F-27888492153F"

  '--- COTGraphsLib ---
  Friend Const COTGraphsLibClassId As String = "2535B598-9241-4C0C-8A3D-68A8EAD2ADA1"
  ''' <summary>
  ''' COTGraphsLib sits among the drawing classes but carries the library's own name. Its pair keeps
  ''' the same order as the others, class identifier first and interface identifier second.
  ''' </summary>
  Friend Const COTGraphsLibInterfaceId As String = "7A5F0CB4-4F38-4F1E-A7C0-727790684F33"

  '--- CSystemPlot ---
  Friend Const CSystemPlotClassId As String = "6A889257-DA35-4CE9-A3EB-8C58EE2E40A9"
  Friend Const CSystemPlotInterfaceId As String = "6F844E06-B09F-4FA5-B3B9-CC35D82500FE"

  '--- CSystemPlotObj ---
  Friend Const CSystemPlotObjClassId As String = "F7ED5DB7-B636-47DD-88AE-39602B23D620"
  ''' <summary>
  ''' CSystemPlot and CSystemPlotObj are separate entries with separate pairs, even though one name
  ''' extends the other.
  ''' </summary>
  Friend Const CSystemPlotObjInterfaceId As String = "A12D524E-2572-4AE6-A8EB-22BB667C2AB6"

  '--- CDrawRegressChannel ---
  Friend Const CDrawRegressChannelClassID As String = "3AA186C0-ECD3-42B4-9B7C-56672F81976B"
  ''' <summary>
  ''' Several names from here on end in ClassID or InterfaceID instead of ClassId or InterfaceId.
  ''' Visual Basic names are not case-sensitive, so referring code finds these constants whichever
  ''' casing it uses. A second constant whose name differed only by case would clash with the first.
  ''' </summary>
  Friend Const CDrawRegressChannelInterfaceID As String = "0EAF7C09-0080-48C0-A0B1-036BEB26E54B"

  '--- CDrawPitchfork ---
  Friend Const CDrawPitchforkClassId As String = "073BD372-4A17-4B61-8BD9-E8BFBCF8CDC8"
  Friend Const CDrawPitchforkInterfaceId As String = "538FFDE1-4752-4404-B532-0579C09D0D29"

  '--- CDrawGannFan ---
  Friend Const CDrawGannFanClassId As String = "64EFA9B0-E63D-40A6-84BF-A31B2F8E18BD"
  Friend Const CDrawGannFanInterfaceId As String = "FA7FED78-4F11-4519-9435-EDA901E8BB9C"

  '--- CDrawCycleLines ---
  Friend Const CDrawCycleLinesClassID As String = "27C7A0F5-2867-43D1-853D-4AB5FD4FB8BF"
  Friend Const CDrawCycleLinesInterfaceId As String = "A9D3A2FF-745A-412D-A573-A91F8935972E"

  '--- CDrawTironeLevels ---
  Friend Const CDrawTironeLevelsClassID As String = "696E5054-1968-44A9-8859-73909A3AB360"
  Friend Const CDrawTironeLevelsInterfaceId As String = "3BC5D974-9B5A-4682-A345-16DAD695C924"

  '--- CDrawFibonacciExt ---
  Friend Const CDrawFibonacciExtClassID As String = "6DFB6F72-1B6F-4648-9F68-A4BB05607FAE"
  Friend Const CDrawFibonacciExtInterfaceId As String = "ADF0827E-3881-4060-8A23-5820F14ADAE0"

  '--- CDrawFibonacciArc ---
  Friend Const CDrawFibonacciArcClassID As String = "660C6F4D-86BB-4B09-AB92-3DA5448E1199"
  Friend Const CDrawFibonacciArcInterfaceID As String = "1B41BF99-F9B0-4417-80A0-6417335B921C"

  '--- CDrawEllipse ---
  Friend Const CDrawEllipseClassID As String = "95CE5F9E-D1BF-48C3-897F-BD1547A79FB5"
  Friend Const CDrawEllipseInterfaceID As String = "D945EE51-C628-4638-8088-E038830D2319"

  '--- CDrawRectangle ---
  Friend Const CDrawRectangleClassID As String = "08F70D7A-27B1-46DA-B991-AE0D0F89703A"
  Friend Const CDrawRectangleInterfaceID As String = "4BD05925-3D45-44D3-B429-938696DCF402"

  '--- CDrawVLine ---
  Friend Const CDrawVLineClassID As String = "F4253329-E909-4F0D-BD9C-0A3D90FEAE0B"
  Friend Const CDrawVLineInterfaceID As String = "159596B1-62C8-479B-A5C2-D69C3EC2EE9A"

  '--- CDrawParallelLines ---
  Friend Const CDrawParallelLinesClassID As String = "68A9E43B-7EDA-4362-A9ED-07F411A28B34"
  Friend Const CDrawParallelLinesInterfaceID As String = "43AFD6EB-347E-4D1A-8FA0-8B2FB11DB032"

  '--- CDrawArrow ---
  Friend Const CDrawArrowClassID As String = "40764581-86EE-4E2B-A8C2-0AC69B94CBF0"
  Friend Const CDrawArrowInterfaceID As String = "B3D396CB-E46E-4D4D-8909-16E179FA4190"

  '--- CDrawSineWave ---
  Friend Const CDrawSineWaveClassID As String = "52A508F6-749D-49A7-9FA5-6CE31F79621C"
  Friend Const CDrawSineWaveInterfaceID As String = "DA9CC422-456F-45B7-89F4-A6E2581C459C"

  '--- CDrawInsideRange ---
  Friend Const CDrawInsideRangeClassID As String = "A4B9C4EA-3E61-46D5-9644-727DF4E9D9A1"
  Friend Const CDrawInsideRangeInterfaceID As String = "CEC40AD6-8E4D-4D4D-A49D-61E7B3009D8A"

  '--- CDrawOutsideRange ---
  Friend Const CDrawOutsideRangeClassID As String = "EB6CF29D-55CF-4C5F-9ADF-858AEE424C31"
  Friend Const CDrawOutsideRangeInterfaceID As String = "8B5F9FEB-1DFA-42D7-8A44-753FF5304D2F"

  '--- CDrawTarget ---
  Friend Const CDrawTargetClassID As String = "027FED4F-23BF-4F82-9DCA-463C7CA969F5"
  Friend Const CDrawTargetInterfaceID As String = "698EA3F6-A1D6-4469-9911-6D27738E294B"

  '--- CDrawText ---
  Friend Const CDrawTextClassID As String = "309E284D-63EF-4915-A83D-40C1F85C5620"
  ''' <summary>
  ''' This is the last pair in the module. Another class's entry goes after it as a new commented
  ''' block, with the class identifier first and the interface identifier second.
  ''' </summary>
  Friend Const CDrawTextInterfaceID As String = "8A9B3AE3-BF06-49F6-A9D9-BA9DBA27AF3B"

End Module
