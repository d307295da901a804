/*
 * Persists streamed entities keyed by id and partition, and is disposable.
 */
using System;

using LoungeRepo.Contracts.Normalizer;

namespace LoungeRepo.Contracts.EntityStore
{
    public interface IEntityStore : IDisposable
    {
        void Store(IStreamedEntity streamedEntity);
        IStreamedEntity Load(string id, string partition);
        void Delete(string id, string partition);
    }
}
