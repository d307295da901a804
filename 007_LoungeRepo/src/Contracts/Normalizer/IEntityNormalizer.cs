/*
 * Converts entity object graphs to and from normalized entities. During denormalization, the
 * resolution delegate turns a stored identity reference back into an object.
 */
using System;
using System.Collections.Generic;
using LoungeRepo.Contracts.Core;

namespace LoungeRepo.Contracts.Normalizer
{
    public delegate Object EntityResolutionRequestDelegate(ILoungeRepoEntityIdentity entityReference);

    public interface IEntityNormalizer
    {
        IEnumerable<INormalizedEntity> Normalize(Object entityObject);
        Object Denormalize(INormalizedEntity normalizedEntity);
        Boolean TryExtractEntityIdentity(Object entityObject, out ILoungeRepoEntityIdentity entityIdentity);
    }
}
