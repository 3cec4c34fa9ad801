/// <summary>
/// Holds fixed strings for the project name and the assembly and API GUIDs.
/// </summary>
static class modGUIDs
{
    public const string PROJECT_NAME = "QuameNix";
    public const string ASSEMBLY_GUID = "41F65DB2-AF8B-48AF-81C3-A454C17F1018";

    public const string STRATEGYRUNNERAPI_GUID = "340C2490-94A8-466D-8239-FF05E3F946FB";
}
