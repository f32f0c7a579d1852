// Stand-in for the host's site script library, the part that builds and runs the menus of an
// exported page (LMSimpleMenuConfigTemplate, LMSimpleMenuBuilder, LMSimpleMenuCool). The host
// can't be had; this holds only what the plug-in's exported script calls.

// Each menu instance's template: {html: ..., css: ...}, with @ObjectName@ in place of the div id.
var LMSimpleMenuConfigTemplate = {};

// Puts the template's CSS into a style element and its HTML into the menu's div.
function LMSimpleMenuBuilder(id, html, css) {
  var div = document.getElementById(id);
  if (!div) return;
  var style = document.createElement('style');
  style.textContent = css.split('@ObjectName@').join(id);
  document.head.appendChild(style);
  div.innerHTML = html.split('@ObjectName@').join(id);
}

// Opens the list under (or beside) a hovered item, closes it when the pointer leaves both, follows
// an item's link on a click and, when autodocked, keeps the menu at the top of the window.
function LMSimpleMenuCool(id, options) {
  var div = document.getElementById(id);
  if (!div) return null;
  var horizontal = options.orientation === 'horizontal';
  var lists = Array.prototype.slice.call(div.querySelectorAll('ul[data-listitem-parent]'));
  var items = Array.prototype.slice.call(div.querySelectorAll('li[data-index]'));
  var timer = null;

  function onPath(parent, path) {
    return path !== null && (path === parent || path.indexOf(parent + '-') === 0);
  }

  function place(list, parent) {
    var li = div.querySelector("li[data-index='" + parent + "']");
    var box = div.getBoundingClientRect(), rect = li.getBoundingClientRect();
    var below = horizontal && li.getAttribute('data-level') === '0';
    list.style.left = ((below ? rect.left : rect.right) - box.left) + 'px';
    list.style.top = ((below ? rect.bottom : rect.top) - box.top) + 'px';
  }

  function open(list) {
    list.setAttribute('data-hover', '1');
    list.style.display = 'block';
    if (options.animation === 'none') return;
    list.style.transition = 'opacity 0.25s';
    list.style.opacity = '0';
    void list.offsetWidth;
    list.style.opacity = '1';
  }

  function close(list) {
    list.setAttribute('data-hover', '0');
    list.style.display = 'none';
  }

  // Keeps open the lists on the path to the hovered item (a data-index such as "0-1").
  function show(path) {
    lists.forEach(function (list) {
      var parent = list.getAttribute('data-listitem-parent');
      if (onPath(parent, path)) {
        if (list.getAttribute('data-hover') !== '1') {
          place(list, parent);
          open(list);
        }
      } else if (list.getAttribute('data-hover') === '1') {
        close(list);
      }
    });
  }

  function enter(path) {
    clearTimeout(timer);
    show(path);
  }

  function leave() {
    clearTimeout(timer);
    timer = setTimeout(function () { show(null); }, 300);
  }

  function follow(link) {
    var branch = link.getAttribute('data-branch');
    if (!branch) return;
    var params = {};
    branch.split('&').forEach(function (pair) {
      var parts = pair.split('=');
      params[parts[0]] = decodeURIComponent(parts[1] || '');
    });
    if (!params.url) return;
    setTimeout(function () {
      if (params.target) window.open(params.url, params.target);
      else window.location.href = params.url;
    }, (parseFloat(params.delay) || 0) * 1000);
  }

  items.forEach(function (li) {
    li.addEventListener('mouseenter', function () { enter(li.getAttribute('data-index')); });
    li.addEventListener('mouseleave', leave);
    var link = li.querySelector('a');
    if (link) link.addEventListener('click', function () { follow(link); });
  });
  lists.forEach(function (list) {
    list.addEventListener('mouseenter', function () { enter(list.getAttribute('data-listitem-parent')); });
    list.addEventListener('mouseleave', leave);
  });

  if (options.autodocked) {
    var top = div.getBoundingClientRect().top + window.pageYOffset;
    window.addEventListener('scroll', function () {
      var docked = window.pageYOffset > top;
      div.style.position = docked ? 'fixed' : '';
      div.style.top = docked ? '0px' : '';
    });
  }
  return { element: div, show: show };
}
