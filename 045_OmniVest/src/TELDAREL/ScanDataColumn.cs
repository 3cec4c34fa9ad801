/*
 * Describes a column of scan data and converts between its enuScanDataType and the matching .NET
 * type. SystemType applies the forward mapping to the column's own Type, and
 * SystemTypeToScanDataType maps the other way. Both throw ArgumentOutOfRangeException for any type
 * they do not list.
 */
using System;
using System.Runtime.Serialization;
using System.ServiceModel;

namespace TELDAREL
{
    [DataContract]
    public class ScanDataColumn
    {
        [DataMember]
        public enuScanDataType Type;
        [DataMember]
        public short Id;
        [DataMember]
        public string Name;
        [DataMember]
        public string Description;
        [DataMember]
        public string Category;
        [DataMember]
        public short DisplayOrder;
        [DataMember]
        public short DisplayWidth;
        /// <summary>
        /// Field and Intraday have no DataMember attribute, so the data contract serializer leaves
        /// them out and they arrive at their default values on the receiving side.
        /// </summary>
        public string Field;
        public bool Intraday;

        public Type SystemType { get { return ScanDataTypeToSystemType(Type); } }

        /// <summary>
        /// Bit and Boolean both map to Boolean; Decimal maps to decimal.
        /// </summary>
        public static Type ScanDataTypeToSystemType(enuScanDataType scanType)
        {
            switch (scanType)
            {
                case enuScanDataType.Bit: return typeof(Boolean);
                case enuScanDataType.Byte: return typeof(Byte);
                case enuScanDataType.Boolean: return typeof(Boolean);
                case enuScanDataType.Int16: return typeof(Int16);
                case enuScanDataType.Int32: return typeof(Int32);
                case enuScanDataType.Int64: return typeof(Int64);
                case enuScanDataType.Float: return typeof(float);
                case enuScanDataType.Double: return typeof(Double);
                case enuScanDataType.Decimal: return typeof(decimal);
                case enuScanDataType.String: return typeof(string);
                case enuScanDataType.DateTime: return typeof(System.DateTime);
                // Any enum value not listed above lands here, including a number cast into the
                // enum.
                default: throw new ArgumentOutOfRangeException("ScanDataType not recognized: " + scanType.ToString());
            }
        }
        /// <summary>
        /// Checks are exact type matches, so a nullable type such as int? is not recognised and
        /// throws. bool always maps back to Boolean and never to Bit, so a Bit column comes back as
        /// Boolean after a round trip.
        /// </summary>
        public static enuScanDataType SystemTypeToScanDataType(Type systemType)
        {
            if (systemType == typeof(Double)) return enuScanDataType.Double;
            if (systemType == typeof(float)) return enuScanDataType.Float;
            if (systemType == typeof(decimal)) return enuScanDataType.Decimal;
            if (systemType == typeof(Int16)) return enuScanDataType.Int16;
            if (systemType == typeof(Int32)) return enuScanDataType.Int32;
            if (systemType == typeof(Int64)) return enuScanDataType.Int64;
            if (systemType == typeof(string)) return enuScanDataType.String;
            if (systemType == typeof(Byte)) return enuScanDataType.Byte;
            if (systemType == typeof(bool)) return enuScanDataType.Boolean;
            if (systemType == typeof(System.DateTime)) return enuScanDataType.DateTime;

            throw new ArgumentOutOfRangeException("System Type not recognized: " + systemType.ToString());
        }
    }
}
