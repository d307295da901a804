/*
 * Keeps entities keyed by id and partition so they can be found again or listed by type.
 */
using System;
using System.Collections.Generic;

namespace LoungeRepo.Contracts.EntityCache
{
    public interface IEntityCache
    {
        void Register(Object entity, string id, string partition);
        void Evict(string id, string partition);
    
        IEnumerable<T> GetByType<T>();
        Boolean TryGetByKey(string id, string partition, out object entity);
    }
}
