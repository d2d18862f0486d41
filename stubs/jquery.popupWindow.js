// Stand-in for the jQuery plug-in jquery.popupWindow, which no registry serves: a click on each
// matched element opens options.windowURL in a window named options.windowName.
(function ($) {
    $.fn.popupWindow = function (options) {
        return this.click(function () {
            window.open(options.windowURL, options.windowName, 'height=' + options.height + ',width=' + options.width +
                ',scrollbars=' + (options.scrollbars ? 'yes' : 'no'));
            return false;
        });
    };
})(jQuery);
