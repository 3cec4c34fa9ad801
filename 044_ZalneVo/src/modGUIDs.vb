''' <summary>
''' Supplies a set of GUID strings, grouped by the type each constant is named after, so that other
''' code reads each value by name rather than repeating the literal. Most types get three constants:
''' a class id, an interface id and an event id. A few get only the class and interface pair. All
''' are Friend, so only code inside this assembly can read them, and each value needs to stay
''' distinct from the others because two entries sharing one could not be told apart by whatever
''' looks them up.
''' </summary>
Public Module modGUIDs
    ''' <summary>
    ''' Each value here is a bare hyphenated GUID in the 8-4-4-4-12 layout, without braces, so it
    ''' can be parsed as standard GUID text.
    ''' </summary>
    Friend Const ASSEMBLY_GUID As String = "CC1008DB-A42F-4D25-A76E-ACE462DFCD88" 'TTP 4831
    ''' <summary>
    ''' These first two groups are pairs with no event id, unlike most groups below.
    ''' </summary>
    Friend Const CNSDataLibClassId As String = "EF0A4B21-6F63-42B8-B3D1-1567A09425B5"
    Friend Const CNSDataLibInterfaceId As String = "F340B0F0-B8B2-4BB9-A321-4B44FEDA1028"
    Friend Const CLSNSDataClassId As String = "D50B2383-7E47-4C55-B6A9-58E8203CC9E4"
    Friend Const CLSNSDataInterfaceId As String = "DE8F6416-C8C7-4C89-9609-5741985791DA"
    ''' <summary>
    ''' From here most types follow the ClassId, InterfaceId, EventID order. VB names are
    ''' case-insensitive, so the mixed Id and ID spellings of the suffixes make no difference to
    ''' code that refers to them.
    ''' </summary>
    Friend Const CBatchDownloadClassID As String = "5FDE31DE-5307-460A-A34E-ACD300C08657"
    Friend Const CBatchDownloadInterfaceID As String = "F56C1AA7-49C4-4F50-8774-867EBCDF7338"
    Friend Const CBatchDownloadEventID As String = "D4531235-1CB6-431E-BAE7-448032D8157D"

    ''' <summary>
    ''' Only a class and interface pair, like the two groups at the top of the module.
    ''' </summary>
    Friend Const CIniClassId As String = "77BCE42C-1A5A-4586-AF46-1F999F6997AD"
    Friend Const CIniInterfaceId As String = "B5849F0B-5DBC-456F-B6C5-C5A9FB922BAE"

    Friend Const CEODNSDataClassId As String = "420BDF6B-0AB7-4B07-BD91-FF4BF0B705B6"
    Friend Const CEODNSDataInterfaceId As String = "D9196881-EBE2-41E6-B34F-3CA1BAFE2FA5"
    Friend Const CEODNSDataEventsId As String = "6C7B842B-F69F-4423-AB50-11FD589E0359"
    ''' <summary>
    ''' This set and the V2 set below hold separate values, so each version of the control has its
    ''' own identifiers.
    ''' </summary>
    Friend Const ctlOmniScansClassId As String = "95ACEDA5-9019-4C4F-80B7-327F77CC405F"
    Friend Const ctlOmniScansInterfaceId As String = "986872A6-2D77-4A5A-9568-5E6B0E084AD8"
    Friend Const ctlOmniScansEventID As String = "3DDF234F-D2CA-4B03-BD40-6BDE4032687D"

    Friend Const ctlOmniScansV2ClassId As String = "18C51A2C-1AF7-491D-9CFE-B52340FE2EC9"
    Friend Const ctlOmniScansV2InterfaceId As String = "E3EA033E-C4DA-480D-9AB7-E69CE490817A"
    Friend Const ctlOmniScansV2EventID As String = "EA5A87A3-DB98-4155-AC8B-17B5EA644582"

    ''' <summary>
    ''' Another pair without an event id, followed by a full triple for COmniScans.
    ''' </summary>
    Friend Const frmOmniScanClassID As String = "3274EA92-B9DF-4424-9BBC-582E8E41B3A0"
    Friend Const frmOmniScanInterfaceId As String = "8FB56E96-C4A1-4B48-9322-5B54782B785B"
    Friend Const COmniScansClassId As String = "0AF779AB-1E53-4DE6-839B-CD28F40B997B"
    Friend Const COmniScansInterfaceId As String = "1D849F48-9205-4770-BE42-D81FA841B85D"
    Friend Const COmniScansEventID As String = "6D751E7D-CB2E-479A-AB0A-DF809177CD95"

    ''' <summary>
    ''' The COS_ block covers seven types, each with its own triple, so there are 21 constants from
    ''' here to the next blank line.
    ''' </summary>
    Friend Const COS_SymbolListMgrClassId As String = "411B07F2-E715-4FED-B376-B9563B77DEF2"
    Friend Const COS_SymbolListMgrInterfaceId As String = "FA0F06A8-5C52-44FB-89FB-295807FEB840"
    Friend Const COS_SymbolListMgrEventID As String = "CEB98B5B-07F4-4367-A2D7-235814357A2C"
    Friend Const COS_SymbolListClassId As String = "D0B4DE82-3292-45D4-BC0F-73E6FBAA7E56"
    Friend Const COS_SymbolListInterfaceId As String = "B8DA05C2-1AB7-4B05-B4DB-F06A173F127F"
    Friend Const COS_SymbolListEventID As String = "78F2097C-88D9-4F63-8883-DB3A15D6C7A7"
    Friend Const COS_SymbolListFolderClassId As String = "1E674949-E4DA-49EB-8B1F-FE1E0697A1D4"
    Friend Const COS_SymbolListFolderInterfaceId As String = "4A788B40-4EAB-4952-9D36-DC541380B781"
    Friend Const COS_SymbolListFolderEventID As String = "67B5D18F-772D-4B90-9759-6A361CD53794"
    Friend Const COS_SymbolListFolderCollClassId As String = "F4535122-D9F5-45A9-94E0-71FECD8AB201"
    Friend Const COS_SymbolListFolderCollInterfaceId As String = "EE2881D7-9EF3-4715-819E-E059F6A67CF0"
    Friend Const COS_SymbolListFolderCollEventID As String = "773CEA96-9725-4D95-B697-A45C319216E1"
    Friend Const COS_SymbolListCollClassId As String = "02621834-8BC6-4F5F-9752-0E196D2F7965"
    Friend Const COS_SymbolListCollInterfaceId As String = "23AE86BC-7489-4870-8F27-FC1D7A3AA5B3"
    Friend Const COS_SymbolListCollEventID As String = "853F4E95-3E74-4702-842A-978A8C31E004"
    Friend Const COS_CriteriaRuleClassId As String = "6A925225-16AE-41E4-8C10-A84A86C95E36"
    Friend Const COS_CriteriaRuleInterfaceId As String = "5F190EF5-1BC4-4B97-A534-442718B6F2B8"
    Friend Const COS_CriteriaRuleEventID As String = "B05D7192-3430-46EA-91E8-927AF231EE58"
    Friend Const COS_CriteriaRuleCollClassId As String = "B51271CB-3ACF-4C15-8519-E209375FA5A2"
    Friend Const COS_CriteriaRuleCollInterfaceId As String = "3D580E33-9AC3-4417-98D1-173A3E809D63"
    Friend Const COS_CriteriaRuleCollEventID As String = "CE2FC6F4-5CE9-4BE9-AC5D-0A9763E65E6C"

    ''' <summary>
    ''' CCustomGroup, CCustomGroupCollection and CCustomGroupManager each get a full triple.
    ''' </summary>
    Friend Const CCustomGroupClassId As String = "801AFF2F-8E37-4EC7-AC98-C47245C24EFA"
    Friend Const CCustomGroupInterfaceId As String = "0C60CBFC-E19A-45BC-8D7B-9D2C9F1E1D6A"
    Friend Const CCustomGroupEventID As String = "500083CA-1EF0-4EF7-B19F-80F742763232"
    Friend Const CCustomGroupCollectionClassId As String = "7CBD5C8F-2AB7-4A92-960F-08A2009EAF88"
    Friend Const CCustomGroupCollectionInterfaceId As String = "E2885A86-7C6B-4E51-8E69-8BB36CDBB268"
    Friend Const CCustomGroupCollectionEventID As String = "068A1B8D-6C75-4ACC-969D-E02D5E9A246A"
    Friend Const CCustomGroupManagerClassId As String = "A4AE4920-5CB2-4470-94EB-854009DD0A99"
    Friend Const CCustomGroupManagerInterfaceId As String = "2049E5A9-6BC7-401F-9884-33C32DF1C48B"
    Friend Const CCustomGroupManagerEventID As String = "D2B17692-5EB3-47A6-896F-D5DD0C2B75EE"

    Friend Const CNSSymbolClassId As String = "6777DC2E-8ADD-4417-AE1D-75D407C1C13B"
    Friend Const CNSSymbolInterfaceId As String = "86CC31FF-99CF-4CB0-BCA0-5268B6F55DC1"
    Friend Const CNSSymbolEventID As String = "9FEBBDFB-2206-48DB-A217-B36C844AA88C"
    Friend Const CSecurityClassId As String = "823854F9-4E98-480E-BA61-83194290C862"
    Friend Const CSecurityInterfaceId As String = "4905C1D4-93E1-485C-9BD9-4C0D68863B55"
    Friend Const CSecurityEventID As String = "F98CFA3E-CDC4-4ACD-A82A-EAD28F3AD151"

    ''' <summary>
    ''' The subscription type and its collection follow the same triple pattern.
    ''' </summary>
    Friend Const CSubscriptionClassId As String = "B709F141-1288-418F-AEF6-D05602EFD382"
    Friend Const CSubscriptionInterfaceId As String = "E3FC4D1A-AD66-49EE-9576-6B0C72C75ADE"
    Friend Const CSubscriptionEventID As String = "248CE9F8-692F-49A3-8813-25F2086F3EE9"
    Friend Const CSubscriptionCollectionClassId As String = "763FFD31-85DA-4DC9-A232-85D566B7F37E"
    Friend Const CSubscriptionCollectionInterfaceId As String = "388A7DA1-4950-4654-8E1B-21A380A76F58"
    Friend Const CSubscriptionCollectionEventID As String = "4E084F65-D662-4FE5-81AD-8FF7CAE983C6"

    ''' <summary>
    ''' The two manager groups spell their suffixes InterfaceID and EventsID, which is only a naming
    ''' difference from the other groups.
    ''' </summary>
    Friend Const CMarketScansManagerClassId As String = "BF5C107F-467F-4406-9A0E-52B3336C6E47"
    Friend Const CMarketScansManagerInterfaceID As String = "011B7526-5B31-49C1-92C5-EFD36F6AA3AA"
    Friend Const CMarketScansManagerEventsID As String = "6B4F679E-5DFA-44C2-9085-18A53964C47E"

    Friend Const COmniVestAccountsManagerClassId As String = "613B2213-396E-4FE8-8C3A-E287C0F32F8A"
    Friend Const COmniVestAccountsManagerInterfaceID As String = "DE788F0F-B8A1-4016-83EF-027A2C69621F"
    Friend Const COmniVestAccountsManagerEventsID As String = "49DCD7D8-F7A9-4C6D-A1FD-37EE7D9B0CAC"

End Module
