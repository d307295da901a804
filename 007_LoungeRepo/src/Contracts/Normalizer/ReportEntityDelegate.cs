/*
 * Callback that receives an entity object together with its identity.
 */
using System;
using LoungeRepo.Contracts.Core;

namespace LoungeRepo.Contracts.Normalizer
{
    public delegate void ReportEntityDelegate(Object entity, ILoungeRepoEntityIdentity entityIdentity);
}
