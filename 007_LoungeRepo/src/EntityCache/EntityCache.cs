/*
 * Keeps one object per identity key in a dictionary. The repository reads it before going to the
 * entity store, and evicts the entry on delete.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using LoungeRepo.Contracts.Core;
using LoungeRepo.Contracts.EntityCache;

namespace LoungeRepo.EntityCache
{
    /// <summary>
    /// The entities a repository has stored or loaded, by id and partition.
    /// </summary>
    internal class EntityCache : IEntityCache
    {
        private readonly Dictionary<string, object> entities = new Dictionary<string, object>();

        public void Register(Object entity, string id, string partition)
        {
            // The indexer overwrites, so registering the same id and partition again replaces the
            // earlier object rather than throwing.
            entities[Key(id, partition)] = entity;
        }

        public void Evict(string id, string partition)
        {
            // Evicting a key that is not cached does nothing.
            entities.Remove(Key(id, partition));
        }

        public IEnumerable<T> GetByType<T>()
        {
            // ToList takes a snapshot, so callers may keep enumerating while entries are
            // registered or evicted.
            return entities.Values.OfType<T>().ToList();
        }

        public bool TryGetByKey(string id, string partition, out object entity)
        {
            return entities.TryGetValue(Key(id, partition), out entity);
        }

        private static string Key(string id, string partition)
        {
            // Keys take the form partition/id, e.g. id "a" in partition "p" gives "p/a", and the
            // empty partition gives "/a".
            return new LoungeRepoEntityIdentity(id, partition).BuildRefId();
        }
    }
}
