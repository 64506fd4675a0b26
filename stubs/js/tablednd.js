/*
 * Stands in for the plain-script "TableDnD" (~/js/tablednd.js; not the jQuery plugin of the npm package tablednd,
 * which is served as ~/js/jquery.tablednd.js), which no package registry serves: new TableDnD(), .init(table) lets the
 * rows of the table be reordered by dragging, and .onDrop(table, row), when set, is called after a row is dropped.
 * Built on jQuery UI's sortable.
 */
function TableDnD() {
    this.onDrop = null;
}
TableDnD.prototype.init = function (table) {
    var self = this;
    if (!table) return;
    jQuery(table).children('tbody').sortable({
        items: '> tr', axis: 'y', cursor: 'move',
        stop: function (e, ui) { if (typeof self.onDrop === 'function') self.onDrop(table, ui.item[0]); }
    });
};
