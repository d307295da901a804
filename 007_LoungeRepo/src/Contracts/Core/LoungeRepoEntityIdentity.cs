/*
 * Holds an entity id and a partition, both fixed at construction because their setters are
 * private.
 */
namespace LoungeRepo.Contracts.Core{
	public class LoungeRepoEntityIdentity : ILoungeRepoEntityIdentity    {
	        /// <summary>
	        /// Delegates to the two-argument constructor, passing an empty string as the partition.
	        /// </summary>
	        public LoungeRepoEntityIdentity(string id) : this(id,""){}
	        public LoungeRepoEntityIdentity(string id, string partition)
	        {
	            this.Id = id;
	            this.Partition = partition;
	        }
	        public string Id { get; private set; }
	        public string Partition { get; private set; }
	   }
}
