/*
 * Runs the registered operations in the order they were registered, passing each result into the
 * next one. It throws an exception naming the operation type as soon as one reports Error, so
 * later operations are skipped.
 */
using System;
using System.Collections.Generic;

namespace QuareTix.MeteoSynModul.Infrastructure
{
    public class Pipeline<T>
    {
        private readonly List<IOperation<T>> operations = new List<IOperation<T>>();

        public Pipeline<T> Register(IOperation<T> operation)
        {
            operations.Add(operation);
            // Returning this lets Register calls be chained.
            return this;
        }

        public T Execute(T current)
        {
            foreach (IOperation<T> operation in operations)
            {
                current = operation.Execute(current);
                if (operation.Error)
                {
                    throw new Exception("pipline exception at " + operation.GetType());
                }
            }
            return current;
        }
    }
}
