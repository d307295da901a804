namespace LoungeRepo.Contracts.Core
{
    public static class LoungeRepoEntityIdentityExtensions
    {
        /// <summary>
        /// The key of an identity: its partition and its id.
        /// </summary>
        public static string BuildRefId(this ILoungeRepoEntityIdentity identity)
        {
            return identity.Partition + "/" + identity.Id;
        }
    }
}
