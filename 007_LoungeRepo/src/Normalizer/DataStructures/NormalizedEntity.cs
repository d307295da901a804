using System;
using LoungeRepo.Contracts.Core;
using LoungeRepo.Contracts.Normalizer;

namespace LoungeRepo.Normalizer.DataStructures
{
    /// <summary>
    /// NormalizedEntity is a deflated entity
    /// </summary>
    [Serializable]
    internal class NormalizedEntity : 
        NormalizedObject, INormalizedEntity
    {
        /// <summary>
        /// Gets the id of the entity
        /// </summary>
        public string Id { get; private set; }

        /// <summary>
        /// Gets the partition of the entity
        /// </summary>
        public string Partition { get; private set; }

        /// <summary>
        /// Gets the normalized reference ID that represents this normalized entity
        /// </summary>
        public override string RefId
        {
            // Recomputed on every read instead of being cached in a field, so no extra state is
            // serialized with the entity.
            get { return this.BuildRefId(); }
        }

        /// <summary>
        /// Protected serialization constructor
        /// </summary>
        [CoverageExclude]
        protected NormalizedEntity() { }

        /// <summary>
        /// Initializes a new instance of the <see cref="NormalizedEntity" /> class.
        /// </summary>
        /// <param name="id">The id.</param>
        /// <param name="partition">The partition.</param>
        /// <param name="objectType">Type of the object.</param>
        public NormalizedEntity(string id, string partition, Type objectType) :
            base(objectType)
        {
            // Stored as given, with no null or empty checks; the private setters mean only
            // construction or deserialization sets them.
            Id = id;
            Partition = partition;
        }
    }
}
