/*
 * Adapts the object graph normalizer and denormalizer to IEntityNormalizer. It holds the two
 * delegates passed to its constructor and hands them to a fresh worker on each call. Normalize
 * accepts only objects for which EntityRecognizer yields an identity, and throws
 * NormalizerException otherwise.
 */
using System;
using System.Collections.Generic;
using LoungeRepo.Contracts.Normalizer;
using LoungeRepo.Contracts.Core;

namespace LoungeRepo.Normalizer
{
    public class EntityNormalizer : IEntityNormalizer
    {
        private readonly ReportEntityDelegate reportEntity;
        private readonly EntityResolutionRequestDelegate resolveEntityReference;

        public EntityNormalizer(EntityResolutionRequestDelegate resolveEntityReference, ReportEntityDelegate reportEntity)
        {
            this.reportEntity = reportEntity;
            this.resolveEntityReference = resolveEntityReference;
        }

        public IEnumerable<INormalizedEntity> Normalize(object entityObject)
        {
            // A new normalizer is created per call, so nothing carries over between Normalize
            // calls.
            var normalizer = new ObjectGraphNormalizer(reportEntity);

            ILoungeRepoEntityIdentity entityIdentity;
            if (EntityRecognizer.TryExtractEntityIdentity(entityObject, out entityIdentity))
                return normalizer.NormalizeEntityGraph(entityObject, entityIdentity);
            else
                throw new NormalizerException(String.Format("Invalid entity type {0}! Must implement ILoungeRepoEntityIdentity", entityObject.GetType().FullName));
        }

        public object Denormalize(INormalizedEntity normalizedEntity)
        {
            // A fresh denormalizer per call, given both the resolution and the reporting delegate.
            return new ObjectGraphDenormalizer(resolveEntityReference, reportEntity).Denormalize(normalizedEntity);
        }

        public bool TryExtractEntityIdentity(object entityObject, out ILoungeRepoEntityIdentity entityIdentity)
        {
            return EntityRecognizer.TryExtractEntityIdentity(entityObject, out entityIdentity);
        }

    }
}
