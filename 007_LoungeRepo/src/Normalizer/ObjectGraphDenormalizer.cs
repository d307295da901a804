/*
 * Rebuilds an object graph without running any constructors. Denormalize starts at the entity.
 * Materialize creates each instance, registers it in the graph, and then fills its fields through
 * DenormalizeValue. DenormalizeValue recurses into nested normalized objects and passes entity
 * references to the resolution delegate. Because each instance is registered before it is filled,
 * shared and cyclic references come back as one instance. The graph lives as long as this
 * denormalizer, so a normalized object met again returns the instance built for it before.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;
using LoungeRepo.Contracts.Normalizer;
using LoungeRepo.Normalizer.DataStructures;

namespace LoungeRepo.Normalizer
{
    /// <summary>
    /// Rebuilds an entity's object graph from its normalized objects, one instance per normalized
    /// object; entity references are resolved through the repository.
    /// </summary>
    internal class ObjectGraphDenormalizer
    {
        private readonly EntityResolutionRequestDelegate resolveEntityReference;
        private readonly ReportEntityDelegate reportEntity;
        /// <summary>
        /// Keyed by reference identity, so two distinct normalized objects with equal contents
        /// still become two instances.
        /// </summary>
        private readonly Dictionary<INormalizedObject, object> graph = new Dictionary<INormalizedObject, object>(new ObjectGraphNormalizer.ReferenceComparer());

        public ObjectGraphDenormalizer(EntityResolutionRequestDelegate resolveEntityReference, ReportEntityDelegate reportEntity)
        {
            this.resolveEntityReference = resolveEntityReference;
            this.reportEntity = reportEntity;
        }

        public object Denormalize(INormalizedEntity normalizedEntity)
        {
            return Materialize(normalizedEntity);
        }

        private object Materialize(INormalizedObject normalized)
        {
            object obj;
            if (graph.TryGetValue(normalized, out obj))
                return obj;

            // Keys are the names the normalizer wrote: "DeclaringType.field" for objects and the
            // index text "0", "1", … for array elements.
            var fields = normalized.Fields.ToDictionary(f => f.Name, f => f.Value);
            if (normalized.ObjectType.IsArray)
            {
                // The length comes from the field count, so fields "0", "1" and "2" give a length
                // of 3. A gap in the indices makes fields[i.ToString()] throw
                // KeyNotFoundException.
                var array = Array.CreateInstance(normalized.ObjectType.GetElementType(), fields.Count);
                // Registered before its elements are filled, so an element that refers back to
                // this array gets this same array.
                graph.Add(normalized, array);
                for (var i = 0; i < array.Length; i++)
                    array.SetValue(DenormalizeValue(fields[i.ToString()]), i);
                return array;
            }

            obj = FormatterServices.GetUninitializedObject(normalized.ObjectType);
            graph.Add(normalized, obj);
            // Reported before its fields are filled, so a reference back to this entity resolves to it.
            var entity = normalized as INormalizedEntity;
            if (entity != null)
                reportEntity(obj, entity);

            foreach (var field in ObjectGraphNormalizer.GetFields(normalized.ObjectType))
            {
                object value;
                // A field with no stored value keeps the zero or null that GetUninitializedObject
                // gave it. For example, a field added to the class after the data was written
                // stays null.
                if (fields.TryGetValue(ObjectGraphNormalizer.FieldName(field), out value))
                    field.SetValue(obj, DenormalizeValue(value));
            }
            return obj;
        }

        private object DenormalizeValue(object value)
        {
            if (value is NormalizedEntityReference)
                return resolveEntityReference((NormalizedEntityReference)value);
            if (value is INormalizedObject)
                return Materialize((INormalizedObject)value);
            // Plain values such as strings, numbers and null were stored as they are and come back
            // unchanged.
            return value;
        }
    }
}
