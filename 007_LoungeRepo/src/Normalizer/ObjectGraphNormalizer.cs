/*
 * Flattens an entity, and everything it reaches through instance fields, into normalized objects.
 * NormalizeEntityGraph registers the entity and AddFields walks its fields or array elements. For
 * each value, NormalizeValue either keeps it as is, reuses a normalized object already made, turns
 * it into an entity reference, or normalizes it anew. The identity graph is new for each entity,
 * so a non-entity object reached from two entities is stored under each. entityRefIds and
 * normalizedEntities last as long as the instance and collect every entity met, which
 * NormalizeEntityGraph returns.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.CompilerServices;
using LoungeRepo.Contracts.Core;
using LoungeRepo.Contracts.Normalizer;
using LoungeRepo.Normalizer.DataStructures;

namespace LoungeRepo.Normalizer
{
    /// <summary>
    /// Turns an entity's object graph into normalized objects: each object met once, shared
    /// references and cycles kept; entities inside the graph become references and are normalized
    /// on their own.
    /// </summary>
    internal class ObjectGraphNormalizer
    {
        private readonly ReportEntityDelegate reportEntity;
        private readonly List<INormalizedEntity> normalizedEntities = new List<INormalizedEntity>();
        /// <summary>
        /// Ref ids of entities already started. The id is added before the entity's fields are
        /// walked, so an entity reached again, even through a cycle, is normalized only once.
        /// </summary>
        private readonly HashSet<string> entityRefIds = new HashSet<string>();

        public ObjectGraphNormalizer(ReportEntityDelegate reportEntity)
        {
            this.reportEntity = reportEntity;
        }

        public IEnumerable<INormalizedEntity> NormalizeEntityGraph(Object entityObject, ILoungeRepoEntityIdentity entityIdentity)
        {
            entityRefIds.Add(entityIdentity.BuildRefId());
            var normalizedEntity = new NormalizedEntity(entityIdentity.Id, entityIdentity.Partition, entityObject.GetType());
            normalizedEntities.Add(normalizedEntity);
            reportEntity(entityObject, entityIdentity);

            // Seeded with the entity itself, so a field inside this graph that points back at the
            // entity finds its NormalizedEntity here before NormalizeValue reaches the entity
            // check.
            var graph = new Dictionary<object, NormalizedObject>(new ReferenceComparer()) { { entityObject, normalizedEntity } };
            AddFields(entityObject, normalizedEntity, graph);
            return normalizedEntities;
        }

        private void AddFields(object obj, NormalizedObject normalized, Dictionary<object, NormalizedObject> graph)
        {
            var array = obj as Array;
            if (array != null)
            {
                // Elements are named by their index text, which is the naming the denormalizer
                // reads back.
                for (var i = 0; i < array.Length; i++)
                    normalized.AddField(i.ToString(), NormalizeValue(array.GetValue(i), graph));
                return;
            }
            foreach (var field in GetFields(obj.GetType()))
            {
                var value = field.GetValue(obj);
                // GetFields already skips fields declared as delegates; this also drops a delegate
                // held in a field of a wider type such as object.
                if (!(value is Delegate))
                    normalized.AddField(FieldName(field), NormalizeValue(value, graph));
            }
        }

        private object NormalizeValue(object value, Dictionary<object, NormalizedObject> graph)
        {
            // Null and plain values are stored as they are. Any other struct, for example
            // DateTimeOffset, is normalized field by field like an object.
            if (value == null || IsPlainValue(value.GetType()))
                return value;

            NormalizedObject normalized;
            if (graph.TryGetValue(value, out normalized))
                return normalized;

            ILoungeRepoEntityIdentity identity;
            if (EntityRecognizer.TryExtractEntityIdentity(value, out identity))
            {
                // Only the first sighting of an entity normalizes it; every sighting, the first
                // included, is stored as a reference.
                if (!entityRefIds.Contains(identity.BuildRefId()))
                    NormalizeEntityGraph(value, identity);
                return new NormalizedEntityReference(identity);
            }

            normalized = new NormalizedObject(value.GetType());
            // Added before its fields are walked, so a cycle leading back to this value returns
            // the same normalized object instead of recursing forever.
            graph.Add(value, normalized);
            AddFields(value, normalized, graph);
            return normalized;
        }

        private static bool IsPlainValue(Type type)
        {
            return type.IsPrimitive || type.IsEnum || type == typeof(string) || type == typeof(decimal)
                   || type == typeof(Guid) || type == typeof(DateTime) || type == typeof(TimeSpan);
        }

        /// <summary>
        /// Every instance field of the type and its base types, but for delegates (event handlers).
        /// </summary>
        internal static IEnumerable<FieldInfo> GetFields(Type type)
        {
            // Walks each type up the base chain with DeclaredOnly, so private fields of base
            // classes are included and each field is yielded once.
            for (var declaring = type; declaring != null; declaring = declaring.BaseType)
                foreach (var field in declaring.GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
                    if (!typeof(Delegate).IsAssignableFrom(field.FieldType))
                        yield return field;
        }

        internal static string FieldName(FieldInfo field)
        {
            // The declaring type's name keeps same-named fields apart, for example "Base.id" and
            // "Derived.id".
            return field.DeclaringType.Name + "." + field.Name;
        }

        internal class ReferenceComparer : IEqualityComparer<object>
        {
            public new bool Equals(object x, object y)
            {
                return ReferenceEquals(x, y);
            }

            public int GetHashCode(object obj)
            {
                // RuntimeHelpers.GetHashCode ignores any overridden GetHashCode, so objects that
                // define value equality are still told apart per instance.
                return RuntimeHelpers.GetHashCode(obj);
            }
        }
    }
}
