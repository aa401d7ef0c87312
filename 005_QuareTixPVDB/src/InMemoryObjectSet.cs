/*
 * Implements the entity-set and query interfaces over a caller-supplied List, so code written
 * against IObjectSet can run on plain objects in memory. The add, attach, detach and delete
 * methods change that shared list directly. Enumeration and LINQ queries read the list through
 * AsQueryable, so every query sees its current contents. Include records each path and returns the
 * same instance.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.Objects;
using System.Linq;
using System.Linq.Expressions;

namespace QuareTix.PV.DB
{
    public sealed class InMemoryObjectSet<TEntity> : IObjectSet<TEntity>, IQueryable<TEntity>
        where TEntity : class
    {
        /// <summary>
        /// Kept by reference, not copied, so changes made here and by the caller are visible to
        /// each other.
        /// </summary>
        private readonly List<TEntity> _list;
        private readonly List<string> _includes;

        public InMemoryObjectSet(List<TEntity> innerList)
        {
            if (innerList == null)
                throw new ArgumentNullException("innerList");

            _list = innerList;
            _includes = new List<string>();
        }

        public InMemoryObjectSet<TEntity> Include(string path)
        {
            if (String.IsNullOrEmpty(path))
                throw new ArgumentNullException("path");

            _includes.Add(path);
            return this;
        }

        public void AddObject(TEntity entity)
        {
            // Null entities are silently ignored here and in the other mutators.
            if (entity != null)
                _list.Add(entity);
        }

        public void Attach(TEntity entity)
        {
            // Unlike AddObject, this skips an entity already present by Equals, so attaching twice
            // leaves one entry.
            if (entity != null && !_list.Contains(entity))
            {
                _list.Add(entity);
            }
        }

        public void Detach(TEntity entity)
        {
            // List.Remove drops only the first match; an absent entity is a no-op.
            if (entity != null)
                _list.Remove(entity);
        }

        public void DeleteObject(TEntity entity)
        {
            if (entity != null)
                _list.Remove(entity);
        }

        public IEnumerator<TEntity> GetEnumerator()
        {
            foreach(var entity in _list)
                yield return entity;
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        public Type ElementType
        {
            get { return typeof(TEntity); }
        }

        public Expression Expression
        {
            // Each access wraps the live list afresh, and with Provider this lets LINQ operators
            // run as LINQ to Objects.
            get { return _list.AsQueryable().Expression; }
        }

        public IQueryProvider Provider
        {
            get { return _list.AsQueryable().Provider; }
        }
    }
}
