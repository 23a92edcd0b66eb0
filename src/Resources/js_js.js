// Script of the exported pages: shows or hides the box of a replied-to or reposted status.
function triggerIRTbox(id) {
    $('#irtbox' + id).toggle();
}
