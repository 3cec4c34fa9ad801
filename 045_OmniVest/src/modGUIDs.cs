/// <summary>
/// guids
/// </summary>
internal static class modGUIDs
{
	/// <summary>project name</summary>
	public const string PROJECT_NAME = "OmniVest API";

	/// <summary>project guid</summary>
	public const string ASSEMBLY_GUID = "64673E3F-8C10-4750-BA23-DBE947B5D1A8";
}
