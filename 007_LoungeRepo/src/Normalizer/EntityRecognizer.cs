using System;
using LoungeRepo.Contracts.Core;

namespace LoungeRepo.Normalizer
{
    internal static class EntityRecognizer
    {
        /// <summary>
        /// An identity is its own identity, an ILoungeRepoEntity names its own; anything else is no entity.
        /// </summary>
        public static bool TryExtractEntityIdentity(Object entityObject, out ILoungeRepoEntityIdentity entityIdentity)
        {
            entityIdentity = entityObject as ILoungeRepoEntityIdentity;
            if (entityIdentity == null && entityObject is ILoungeRepoEntity)
                entityIdentity = ((ILoungeRepoEntity)entityObject).GetPersistentId();
            return entityIdentity != null;
        }
    }
}
