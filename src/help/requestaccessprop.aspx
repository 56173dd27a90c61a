<%@ Page %>
<!DOCTYPE html>
<html>
<head><title>Permissions Propagated</title></head>
<body><p>This Password List takes its permissions from the folder above it: request access to that folder instead.</p></body>
</html>
