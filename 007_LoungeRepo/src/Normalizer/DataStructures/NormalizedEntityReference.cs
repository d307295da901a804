/*
 * Captures an entity's id and partition at construction as a serializable reference; RefId is not
 * stored but rebuilt from them through BuildRefId on every read.
 */
using System;
using LoungeRepo.Contracts.Core;
using LoungeRepo.Contracts.Normalizer;

namespace LoungeRepo.Normalizer.DataStructures
{
    [Serializable]
    internal class NormalizedEntityReference : ILoungeRepoEntityIdentity, INormalizedObjectReference
    {
        // public constructors
        public NormalizedEntityReference(ILoungeRepoEntityIdentity entity)
        {
            // A null entity throws here.
            Id = entity.Id ;
            Partition = entity.Partition ;
        }

        // properties
        public string Id { get; private set; }
        public string Partition { get; private set; }
        public string RefId
        {
            get { return this.BuildRefId(); }
        }
    }
}
