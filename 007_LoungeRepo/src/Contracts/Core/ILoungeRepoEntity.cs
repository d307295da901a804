namespace LoungeRepo.Contracts.Core
{
    /// <summary>
    /// Marker interface for persisted entities
    /// </summary>
    public interface ILoungeRepoEntity
    {
        ILoungeRepoEntityIdentity GetPersistentId();
    }
}
