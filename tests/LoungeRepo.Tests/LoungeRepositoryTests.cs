/*
 * Tests LoungeRepository end to end against a fresh folder in the temp path. An object graph with
 * a cycle, shared references, an array, value types and an event must round-trip. Entities nested
 * in another graph must be stored on their own in partition stores, prefetch must fill extents,
 * and deleted or unknown ids must fail to load. The serializer and normalizer are also tested
 * alone.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using LoungeRepo.Contracts.Core;
using LoungeRepo.Contracts.EntityStore;
using LoungeRepo.Contracts.Normalizer;
using LoungeRepo.Core;
using LoungeRepo.Core.Extensions;
using LoungeRepo.Normalizer;
using LoungeRepo.Serialization;
using Xunit;

namespace LoungeRepo.Tests
{
    public class LoungeRepositoryTests
    {
        /// <summary>
        /// Node does not implement ILoungeRepoEntity, so it is stored under an id passed to Store;
        /// its fields cover a cycle, a list, an array, value types and an event.
        /// </summary>
        class Node
        {
            public string Name;
            public Node Next;
            public List<Node> Children = new List<Node>();
            public int[] Numbers;
            public DateTime When;
            public TimeSpan Took;
            public DayOfWeek Day;
            /// <summary>
            /// The handlers of this event are not expected to survive storing; the first test
            /// checks that the event is empty after loading.
            /// </summary>
            public event EventHandler Changed;
            public void Subscribe(EventHandler handler) { Changed += handler; }
            public bool HasSubscribers { get { return Changed != null; } }
        }

        /// <summary>
        /// Customer names the partition customers in its identity, which the second test routes to
        /// a separately registered partition store.
        /// </summary>
        class Customer : ILoungeRepoEntity
        {
            public string Id;
            public string Name;
            public Customer Referrer;
            public ILoungeRepoEntityIdentity GetPersistentId() { return new LoungeRepoEntityIdentity(Id, "customers"); }
        }

        class Order : ILoungeRepoEntity
        {
            public string Id;
            public Customer Customer;
            public ILoungeRepoEntityIdentity GetPersistentId() { return new LoungeRepoEntityIdentity(Id); }
        }

        /// <summary>
        /// xUnit creates the class anew for every test, so each test gets its own root folder.
        /// </summary>
        private readonly string root = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());

        [Fact]
        public void GraphWithCycleAndSharedReferencesComesBackAsOneInstancePerObject()
        {
            var a = new Node { Name = "a", Numbers = new[] { 1, 2 }, When = new DateTime(2020, 1, 2), Took = TimeSpan.FromSeconds(7), Day = DayOfWeek.Friday };
            var b = new Node { Name = "b", Next = a };
            // a and b point at each other, and b is also in a.Children, so b is reached along two
            // paths.
            a.Next = b;
            a.Children.Add(b);
            a.Subscribe((s, e) => { });
            // Store and Load use separate repository instances, so the load cannot reuse objects
            // held by the first one.
            new LoungeRepository(root).Store(a, "graph");

            var loaded = new LoungeRepository(root).Load<Node>("graph");

            Assert.Equal("a", loaded.Name);
            // Same rather than Equal: each stored object must come back as exactly one instance,
            // however many references lead to it.
            Assert.Same(loaded, loaded.Next.Next);
            Assert.Same(loaded.Next, loaded.Children.Single());
            // b never set Numbers, so its null must stay null and not become an empty array.
            Assert.Null(loaded.Next.Numbers);
            Assert.Equal(new[] { 1, 2 }, loaded.Numbers);
            Assert.Equal(new DateTime(2020, 1, 2), loaded.When);
            Assert.Equal(TimeSpan.FromSeconds(7), loaded.Took);
            Assert.Equal(DayOfWeek.Friday, loaded.Day);
            Assert.False(loaded.HasSubscribers);
        }

        [Fact]
        public void EntityInsideAnotherGraphIsStoredOnItsOwnAndResolvedOnLoad()
        {
            var customer = new Customer { Id = "c1", Name = "Ann" };
            // The customer refers to itself, so the entity path must also cope with a cycle.
            customer.Referrer = customer;
            var repository = new LoungeRepository(root);
            // Partitions matching the regex ^customers$ are kept under root/elsewhere; customer c1
            // in partition customers lands in root/elsewhere/customers/c1.entity, as the check
            // below shows.
            repository.RegisterPartitionEntityStore("^customers$", Path.Combine(root, "elsewhere"));
            repository.Store(new Order { Id = "o1", Customer = customer });

            Assert.True(File.Exists(Path.Combine(root, "elsewhere", "customers", "c1.entity")));
            var fresh = new LoungeRepository(root);
            // The fresh repository registers the same partition store so that it looks for the
            // customer in the same place.
            fresh.RegisterPartitionEntityStore("^customers$", Path.Combine(root, "elsewhere"));
            var order = fresh.Load<Order>("o1");
            Assert.Equal("Ann", order.Customer.Name);
            Assert.Same(order.Customer, order.Customer.Referrer);
            // Loading the customer by id and partition after the order gives the instance already
            // resolved through the order.
            Assert.Same(order.Customer, fresh.Load<Customer>("c1", "customers"));
        }

        [Fact]
        public void PrefetchFillsTheExtentWithEveryStoredRoot()
        {
            new LoungeRepository(root).Store(new Node { Name = "x" }, "x");
            // y is stored in partition part, so prefetch must find roots in more than one
            // partition.
            new LoungeRepository(root).Store(new Node { Name = "y" }, "y", "part");

            var repository = new LoungeRepository(root);
            // A new repository's extent starts empty and is filled only by what it loads, here by
            // the prefetch.
            Assert.Empty(repository.GetExtent<Node>());
            repository.PrefetchAllEntities();

            Assert.Equal(new[] { "x", "y" }, repository.GetExtent<Node>().Select(n => n.Name).OrderBy(n => n));
        }

        [Fact]
        public void DeletedAndNeverStoredIdsCannotBeLoaded()
        {
            var repository = new LoungeRepository(root);
            repository.Store(new Node { Name = "gone" }, "gone");
            repository.Delete("gone");

            Assert.Empty(repository.GetExtent<Node>());
            // A deleted id throws EntityStoreException on load, and so does an id that was never
            // stored, looked up with an empty partition.
            Assert.Throws<EntityStoreException>(() => repository.Load<Node>("gone"));
            Assert.Throws<EntityStoreException>(() => new LoungeRepository(root).Load("never", ""));
        }

        [Fact]
        public void SerializedEntityIsReadFromItsStart()
        {
            var serializer = new BinarySerializer();
            // Built with lambdas that return null and do nothing; with these, one Customer
            // normalizes to a single item, which Single checks.
            var normalized = new EntityNormalizer(id => null, (entity, id) => { }).Normalize(new Customer { Id = "c1", Name = "Ann" }).Single();

            // Deserialize must read the bytes that Serialize produced from their start and give
            // back the same Id.
            Assert.Equal("c1", serializer.Deserialize(serializer.Serialize(normalized)).Id);
        }

        [Fact]
        public void NormalizingANonEntityThrows()
        {
            var normalizer = new EntityNormalizer(id => null, (entity, id) => { });

            // Node does not implement ILoungeRepoEntity, and Normalize rejects it with
            // NormalizerException.
            Assert.Throws<NormalizerException>(() => normalizer.Normalize(new Node()));
        }
    }
}
