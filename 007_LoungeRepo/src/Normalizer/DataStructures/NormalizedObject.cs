/*
 * Holds one object of a graph as its runtime type plus an ordered list of name and value pairs. It
 * is marked Serializable so the binary serializer can write it with the rest of a normalized
 * entity.
 */
using System;
using System.Collections.Generic;
using LoungeRepo.Contracts.Normalizer;

namespace LoungeRepo.Normalizer.DataStructures
{
    /// <summary>
    /// The fields of one object of a graph; a field's value is a plain value, another
    /// NormalizedObject or a NormalizedEntityReference.
    /// </summary>
    [Serializable]
    internal class NormalizedObject : INormalizedObject
    {
        /// <summary>
        /// A new GUID per instance gives RefId without a counter. Because it is a serialized field,
        /// a deserialized copy keeps the same RefId.
        /// </summary>
        private readonly string refId = Guid.NewGuid().ToString();
        private readonly List<NormalizedField> fields = new List<NormalizedField>();

        [CoverageExclude]
        protected NormalizedObject() { }

        public NormalizedObject(Type objectType)
        {
            ObjectType = objectType;
        }

        /// <summary>
        /// Virtual so a derived type can return another reference id instead of the GUID.
        /// </summary>
        public virtual string RefId
        {
            get { return refId; }
        }

        public Type ObjectType { get; private set; }

        public IEnumerable<INormalizedField> Fields
        {
            // The list is returned without a copy, so fields added later are visible through the
            // same reference.
            get { return fields; }
        }

        public void AddField(string name, object value)
        {
            // Fields keep the order they were added in, and a name added twice is kept twice.
            fields.Add(new NormalizedField(name, value));
        }
    }

    /// <summary>
    /// Serializable like its owner, since each field is written together with the object that holds
    /// it.
    /// </summary>
    [Serializable]
    internal class NormalizedField : INormalizedField
    {
        public NormalizedField(string name, object value)
        {
            Name = name;
            Value = value;
        }

        public string Name { get; private set; }
        public object Value { get; private set; }
    }
}
