/*
 * Batches field value changes for one symbol as WCF contracts. Each DataFieldUpdate pairs a field
 * id with an untyped value, and SymbolDataFieldUpdates groups these under a symbol in a presized
 * list.
 */
namespace TELDAREL
{
    using System.Collections.Generic;
    using System.Runtime.Serialization;

    [DataContract]
    public class DataFieldUpdate
    {
        [DataMember]
        public enuFieldId Id;
        [DataMember]
        public object Value;

        public DataFieldUpdate(enuFieldId id, object value) { Id = id; Value = value; }
    }

    [DataContract]
    public class SymbolDataFieldUpdates
    {
        [DataMember]
        public SymbolInfo Symbol;
        [DataMember]
        public List<DataFieldUpdate> FieldUpdates;

        public SymbolDataFieldUpdates(SymbolInfo symbol, int capacity)
        {
            Symbol = symbol;
            FieldUpdates = new List<DataFieldUpdate>(capacity);
        }
    }
}
