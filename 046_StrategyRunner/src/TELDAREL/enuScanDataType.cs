/*
 * Lists the data kinds a scan value can have, from bit to date-time.
 */
namespace TELDAREL
{
    public enum enuScanDataType
    {
        /// <summary>
        /// No member is 0, so an unset field of this type names no member.
        /// </summary>
        Unknown = -1,
        Bit = 1,
        Byte = 2,
        Boolean = 3,
        Int16 = 4,
        Int32 = 5,
        Int64 = 6,
        Float = 7,
        Double = 8,
        Decimal = 9,
        String = 10,
        DateTime = 11
    }
}
