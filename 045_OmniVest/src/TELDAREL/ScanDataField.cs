/*
 * Holds one scan value with its .NET type, name and short id. Nothing checks that Value matches
 * Type.
 */
using System;

namespace TELDAREL
{
    public class ScanDataField
    {
        public ScanDataField(System.Type type, string name, Int16 id, object value) { Type = type; Name = name; Id = id; Value = value; }
        public System.Type Type { get; set; }
        public String Name { get; set; }
        public Int16 Id { get; set; }
        public object Value { get; set; }
    }
}
