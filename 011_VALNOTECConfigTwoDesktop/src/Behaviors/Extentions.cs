/*
 * Extension that walks the visual tree below an element depth first and yields each descendant of
 * type T in pre-order; a null start yields nothing.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media;

namespace VALNOTEC.Config.Two.Desktop.Behaviors {
    public static class Extentions {
        public static IEnumerable<T> FindVisualChildren<T>(this DependencyObject depObj) where T : DependencyObject {
            if( depObj == null )
                yield break;

            for( int i = 0; i < VisualTreeHelper.GetChildrenCount( depObj ); i++ ) {
                DependencyObject child = VisualTreeHelper.GetChild( depObj, i );
                if( child != null && child is T ) {
                    yield return ( T ) child;
                }

                // The walk goes on below every child, matched or not, so matches nested inside
                // other matches are returned too.
                foreach( T childOfChild in FindVisualChildren<T>( child ) ) {
                    yield return childOfChild;
                }
            }
        }
    }
}
